' Stand-in for the Outlook object model (Microsoft.Office.Interop.Outlook), which cannot be had here.
' The enumerations the add-in uses, with Outlook's values.

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Enum OlAttachmentType
        olByValue = 1
        olByReference = 4
        olEmbeddeditem = 5
        olOLE = 6
    End Enum

    Public Enum OlImportance
        olImportanceLow = 0
        olImportanceNormal = 1
        olImportanceHigh = 2
    End Enum

    Public Enum OlMailRecipientType
        olOriginator = 0
        olTo = 1
        olCC = 2
        olBCC = 3
    End Enum

    Public Enum OlAddressEntryUserType
        olExchangeUserAddressEntry = 0
        olExchangeDistributionListAddressEntry = 1
        olSmtpAddressEntry = 30
        olOtherAddressEntry = 40
    End Enum

    Public Enum OlSaveAsType
        olTXT = 0
        olMSG = 3
        olHTML = 5
        olMSGUnicode = 9
    End Enum

End Namespace
