Option Explicit On
Option Strict On

Imports Renvarex.ProcessNavigator.Common.Helper

''' <summary>
''' The web pages the grpPnOnTheWeb buttons open. Each value is the enumWebPage number that the
''' PNOPENWEBPAGEFROMENUM marker carries to ProcessNavigatorSupport.OpenWebPage.
''' </summary>
Public Enum OpenWebPages
    PNSupport = ProcessNavigatorConstants.enumWebPage.trWebSupportHome
    PNFAQs = ProcessNavigatorConstants.enumWebPage.trWebSupportFAQs
    PNKnowledgeBase = ProcessNavigatorConstants.enumWebPage.trWebSupportKB
    PNSupportForum = ProcessNavigatorConstants.enumWebPage.trWebSupportForum
End Enum
