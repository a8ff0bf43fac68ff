''' <summary>
''' Copies contact, delivery and member details from a tender's XML child elements into module-level
''' global fields, trimming each attribute value. Each reader fills only its own group of globals
''' and then raises a matching "has element" flag for later code to check. The readers are
''' independent of one another, and calling one again overwrites that group's earlier values.
''' </summary>
Module modContactMemberDelFuncs

    Public Function readContactElem(ByVal contactElem As System.Xml.XmlElement) As Boolean

        'This Function will read the values for the contact from the contact element off of the tender

        On Error Resume Next

        ' GetAttribute gives an empty string for an attribute that is absent, so a missing
        ' attribute clears the global instead of keeping an older value.
        gloContactFirstName = Trim((contactElem.GetAttribute("FIRSTNAME")))
        gloContactLastName = Trim((contactElem.GetAttribute("LASTNAME")))
        gloContactMiddleName = Trim((contactElem.GetAttribute("MI")))
        gloContactCompany = Trim((contactElem.GetAttribute("COMPANY")))
        gloContactDept = Trim((contactElem.GetAttribute("DEPT")))
        gloContactPhone1 = Trim((contactElem.GetAttribute("PHONE1")))
        gloContactPhone2 = Trim((contactElem.GetAttribute("PHONE2")))
        gloContactEmail = Trim((contactElem.GetAttribute("EMAIL")))
        gloContactLoyalty = Trim((contactElem.GetAttribute("LOYALTY")))

        ' On Error Resume Next carries on after a failed read, so this flag is set even when some
        ' attributes could not be read.
        gloHasContactElem = True

        ' The result is True on every path, so callers cannot use it to detect a failed read.
        Return True

    End Function

    Public Function readDeliveryElem(ByRef deliveryElem As System.Xml.XmlElement) As Boolean

        'This Function will read the values for the delivery from the delivery element off of the tender

        On Error Resume Next

        gloDeliveryAcct = Trim(deliveryElem.GetAttribute("DELIVERYACCT"))
        gloDeliveryAddr1 = Trim(deliveryElem.GetAttribute("ADDRESS1"))
        gloDeliveryAddr2 = Trim(deliveryElem.GetAttribute("ADDRESS2"))
        gloDeliveryAddr3 = Trim(deliveryElem.GetAttribute("ADDRESS3"))
        ' The delivery and member elements share attribute names such as ADDRESS1, CITY and STATE,
        ' but each fills its own separate set of globals.
        gloDeliveryCity = Trim(deliveryElem.GetAttribute("CITY"))
        gloDeliveryState = Trim(deliveryElem.GetAttribute("STATE"))
        gloDeliveryPostalCode = Trim(deliveryElem.GetAttribute("POSTALCODE"))
        gloDeliveryCrossStreet = Trim(deliveryElem.GetAttribute("CROSSSTREET"))
        gloDeliveryNote = Trim(deliveryElem.GetAttribute("DELIVERYNOTE"))

        gloHasDeliveryElem = True

        Return True

    End Function

    Public Function readMemberInfoElem(ByRef MemberElem As System.Xml.XmlElement) As Boolean

        'This Function will read the values for the member from the member element off of the tender

        On Error Resume Next

        ' This works the same way as the contact reader: blank or missing attributes become empty
        ' strings.
        gloMemberAcct = Trim((MemberElem.GetAttribute("MEMBERACCT")))
        gloMemberAddr1 = Trim((MemberElem.GetAttribute("ADDRESS1")))
        gloMemberAddr2 = Trim((MemberElem.GetAttribute("ADDRESS2")))
        gloMemberAddr3 = Trim((MemberElem.GetAttribute("ADDRESS3")))
        gloMemberCity = Trim((MemberElem.GetAttribute("CITY")))
        gloMemberState = Trim((MemberElem.GetAttribute("STATE")))
        gloMemberPostalCode = Trim((MemberElem.GetAttribute("POSTALCODE")))
        gloMemberNote = Trim((MemberElem.GetAttribute("MEMBERNOTE")))
        gloMemberType = Trim((MemberElem.GetAttribute("MEMBERTYPE")))
        gloMemberStatus = Trim((MemberElem.GetAttribute("MEMBERSTATUS")))
        gloMemberNum = Trim((MemberElem.GetAttribute("MEMBERNUM")))

        gloHasMemberElem = True

        Return True

    End Function

End Module
