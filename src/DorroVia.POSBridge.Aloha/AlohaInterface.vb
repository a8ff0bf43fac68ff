' Holds the enumerations used across AlohaInterface: entry types, the three not-ordered modes,
' modifier codes, and the object type numbers that select what the IberLib53 depot and objects
' enumerate.
Partial Public Class AlohaInterface

#Region "Types"

    ''' <summary>
    ''' popEntryType reuses ET_ITEM; IsItem and IsRevenueItem test the first two values.
    ''' </summary>
    Public Enum EntryType As Byte
        ET_ITEM = 0
        ET_REVENUE_ITEM = 5
        ET_PROMO = 102
        ET_COMP = 103
    End Enum

    ''' <summary>
    ''' IsOrdered treats only these three modes as not ordered.
    ''' </summary>
    Private Enum OrderModeType
        OM_NOT_ORDERED = 80
        OM_SAVED = 81
        OM_HELD = 82
    End Enum

    Public Enum ModCodeType As Byte
        MOD_NONE = 0
        MOD_WITH = 1
        MOD_NO = 2
        MOD_EXTRA = 3
        MOD_SIDE = 4
        MOD_MESSAGE = 5
        MOD_SUBSTITUTE = 6
        MOD_FOR = 7
        MOD_DELETED = 8
        MOD_SUBSTITUE_EXTRA = 9
        MOD_SUBSTITUTE_SIDE = 10
        MOD_INACTIVE = 11
        MOD_PRINTED_DELETED = 12
        MOD_CANCELED = 13
        MOD_LIGHT = 14
        MOD_HEAVY = 15
        MOD_ONLY = 16
        MOD_HALF = 17
        MOD_QUARTER = 18
        MOD_ADD = 19
    End Enum


    ''' <summary>
    ''' Object type numbers passed to GetEnum and FindObjectFromId. The trailing notes name the
    ''' wrapper that enumerates each type.
    ''' </summary>
    Private Enum AlohaType

        FILE_CMP = 5 'Comps
        FILE_EMP = 7
        FILE_ORD = 17 'Order mode
        FILE_PRO = 21 'Promos
        FILE_TDR = 32

        FILE_TRM = 33 'Terminals
        FILE_QUE = 77 'Queues file

        INTERNAL_EMPLOYEES = 500
        INTERNAL_EMP_OPEN_TABLES = 501
        INTERNAL_EMP_CLOSED_TABLES = 502
        INTERNAL_EMP_CLOSED_CHECKS = 506
        ''' <summary>
        ''' Shift n is read as INTERNAL_EMP_SHIFT0 + n, so the shift types follow this value in
        ''' sequence.
        ''' </summary>
        INTERNAL_EMP_SHIFT0 = 507

        INTERNAL_TABLES = 520
        INTERNAL_TABLES_OWNER_EMP = 521 'AlohaInterface.AlohaEmployee
        INTERNAL_TABLES_CHECKS = 526 'AlohaInterface.AlohaChecks

        INTERNAL_CHECKS = 540
        INTERNAL_CHECKS_ENTRIES = 542 'AlohaInterface.AlohaEntry
        INTERNAL_CHECKS_PAYMENTS = 543 'AlohaInterface.AlohaPayments
        INTERNAL_CHECKS_PROMOS = 544 'AlohaInterface.AlohaPromo
        INTERNAL_CHECKS_COMPS = 545 'AlohaInterface.AlohaComp

        INTERNAL_ENTRIES_ITEM_DATA = 562 'AlohaInterface.AlohaMenuItem

        INTERNAL_PROMOS_ITEMS = 621 'AlohaInterface.AlohaEntries
        INTERNAL_QUEUES = 640 'Order Mode Queues
        INTERNAL_QUEUES_HEAD_ORDER = 641 'AlohaInterface.AlohaIntTables

        INTERNAL_TABLES_OPEN_CHECKS = 650 'AlohaInterface.AlohaChecks

        INTERNAL_LOCALSTATE = 720
        INTERNAL_LOCALSTATE_CUR_QUEUE = 730 'AlohaInterface.AlohaLocalState
        INTERNAL_LOCALSTATE_ITEMINFOS = 731 'AlohaInterface.AlohaItemInfos
        INTERNAL_TERMINALS = 780
    End Enum

#End Region
End Class
