Imports System.Xml
Imports System.IO

''' <summary>
''' Process-wide state. The per-order fields (gloItems, gloCurrDoc, gloCheckID, contact, delivery
''' and member data) are single slots, so orders processed at the same time would overwrite each
''' other's values.
''' </summary>
Module Globals
    ''' <summary>
    ''' The pizza-mode half markers. KITCHENMSG text is compared with them trimmed and uppercased.
    ''' </summary>
    Public Const conLeftHalfString As String = "*LEFT HALF*"
    Public Const conRightHalfString As String = "*RIGHT HALF*"

    Public gloInterfaceCredentials As New LoginCredentials
    ''' <summary>
    ''' Non-generic Hashtable, so keys and values are Object and need casts on read.
    ''' </summary>
    Public gloAlohaLoginDictionary As New Hashtable
    Public alohaDepot As IberLib53.IberDepot   'Global Aloha Depot Object

    Public gloExtOrderIDAlohaMenuItem As Integer                'ext order/check ID menu item
    Public gloContactMenuItemID As Integer                      'Contact Phone # and Name menu item (not used)
    Public gloExtOrderAlohaItemDescPrefix As String            'For AlohaMenuExtractor: preface order id with this
    ''' <summary>
    ''' Untyped ArrayList. Entries come back as Object and must be cast by the reader.
    ''' </summary>
    Public gloItems As New ArrayList                            'array of items for current order
    Public gloReadDebout As Boolean = False
    Public gloAlohaLicense As String = "****"                   'license key provided for Aloha (CHEF in CER Config) demo (usually only licensed for 1000 checks)

    ''' <summary>
    ''' Comma-separated printer numbers, the same format as gloCustomChitPrinterList.
    ''' </summary>
    Public gloDeliveryTicketPrinterList As String               'if a delivery ticket is printed, which printers should be printed to
    Public gloMsgPrinterList As String                          'if a message is printed, which printers should be printed to
    Public gloUnitName As String                                'unit's name
    Public gloUnitAddress1 As String                            'unit's address line 1
    Public gloUnitAddress2 As String                            'unit's address line 2
    Public gloPhoneNumber As String                             'unit's phone number
    Public gloCurrDoc As System.Xml.XmlDocument                 'current ordering xml

    Public gloAlohaPrintCmd As IberLib53.IberPrinter                  ' Print command used to print data
    Public gloCurrCheckObject As IberLib53.IberObject                  ' Current Aloha Quick Order Object
    Public gloCheckID As Integer                        ' Current Check ID
    Public gloOnlineOrderID As String                   ' Current Online Order ID
    Public gloCheckName As String                       ' Current Check Name
    Public gloLoggedOnEmployeeID As Integer             'Currently logged on Aloha employee ID
    Public gloClosingEmployeeID As Integer              'Aloha employee ID to use when closing a check
    Public gloReprintCount As Integer                   ' Number of times to reprint
    Public gloMessage As String                         ' Any general message

    ' Debug Level Constants
    Public gloDebugLevel As Integer        '0=None, 1=Errors, 2=Debugs, 3=All  -- used to default errors, logs and debugs to a log file
    Public gloErrorsElem As System.Xml.XmlElement
    Public gloLogsElem As System.Xml.XmlElement
    Public gloDebugsElem As System.Xml.XmlElement

    ' callback response to server and stuff
    Public gloPOSResponse As XmlDocument            'Xml Document set by POSLink that we will fill in prior to a call back/synchronize
    Public gloPOSResponseElem As XmlElement         'Root element for POSResponseElem
    Public gloAddExtOrderID As Boolean              'should we add the external order id to a check name?
    Public gloPaymentApprovalTimeOut As Integer     ' Length of time we will wait for a payment to be approved
    Public gloOrderItems As Boolean ' A Switch to determine if the Menu Items were downloaded or not
    Public gloPrintCheck As Boolean ' If the check should be printed in Aloha
    Public gloOpenItemID As Integer 'moved this up to globals
    Public gloAlohaCmd As IberLib53.IberFuncs                    'reference to iberfuncs
    Public gloAlohaCmdNew As IberLib65.IUpiFohUtil

    'Give users the option of printing the standard chit or a custom chit.
    Public gloCustomChit As String                   'where to put the custom chit programs.
    ''' <summary>
    ''' CreateAndSend splits this list on commas and converts each trimmed entry with CInt, e.g. "1,
    ''' 3" prints to printers 1 and 3. An empty or non-numeric entry throws before that printer is
    ''' sent to.
    ''' </summary>
    Public gloCustomChitPrinterList As String        'printers where we print the custom chits
    Public gloMaxAgeDays As Integer                  'How many days back should we look up new checks on ReadDebout?
    Public gloAddContactLast As Boolean             'add the customer full name to check as last entry
    Public gloEFreqEnabled As Boolean               'if E-Freq is enabled and aloha's cer config allow transactions to be recalled by name (a record is created in the name registry)
    Public gloUsePivotSeat As Boolean               'if Aloha's cer config pivot seat options is set, put the item's under seat one
    ''' <summary>
    ''' When True, CreateAndSend prints half headers and drops the left/right half marker messages
    ''' under mods.
    ''' </summary>
    Public gloPizzaModeEnabled As Boolean                   'enable/disable pizza mode
    Public gloPizzaLeftHalfModItemID As Integer             'item ID in Aloha to use then writing left half or right half messages
    Public gloPizzaRightHalfModItemID As Integer            'item ID in Aloha to use then writing left half or right half messages
    Public gloAddDelDataToCheck As Boolean                  'if a check is a delivery, add the delivery info to the check
    Public gloOrderOrigin As String                         'where did this order come from (possibly use this to set the order mode?

    Public gloPRWebserviceEndpoint As String                'Endpoint of the PR Webservice; Device talks to this webserver
    Public gloPRClientCertificateFilename As String         'Device's client certificate filename
    Public gloPRClientCertificatePassword As String         'Device's client certificate filename's password
    Public gloPRHostId As String                            'Our host id somehow (credential to login to webserver with?)
    Public gloPRHostPwd As String                           'Our password somehow (as above)

    'Command-specific global variables
    'Contact element
    Public gloHasContactElem As Boolean
    Public gloContactFirstName As String
    Public gloContactLastName As String
    Public gloContactMiddleName As String
    Public gloContactCompany As String
    Public gloContactDept As String
    Public gloContactPhone1 As String
    Public gloContactPhone2 As String
    Public gloContactEmail As String
    Public gloContactLoyalty As String
    'Delivery element
    Public gloHasDeliveryElem As Boolean
    Public gloDeliveryAcct As String
    Public gloDeliveryAddr1 As String
    Public gloDeliveryAddr2 As String
    Public gloDeliveryAddr3 As String
    Public gloDeliveryCity As String
    Public gloDeliveryState As String
    Public gloDeliveryPostalCode As String
    Public gloDeliveryCrossStreet As String
    Public gloDeliveryNote As String
    'Member element
    Public gloHasMemberElem As Boolean
    Public gloMemberAcct As String
    Public gloMemberNum As String
    Public gloMemberType As String
    Public gloMemberStatus As String
    Public gloMemberAddr1 As String
    Public gloMemberAddr2 As String
    Public gloMemberAddr3 As String
    Public gloMemberCity As String
    Public gloMemberState As String
    Public gloMemberPostalCode As String
    Public gloMemberNote As String


End Module
