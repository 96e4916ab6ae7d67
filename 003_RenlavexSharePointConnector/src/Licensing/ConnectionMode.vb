''' <summary>
''' The components a licence edition may permit (LicenseChecker.CheckProduct).
''' </summary>
Friend Enum ConnectionMode
    V5Connector
    V6Connector
    V7Connector
    dtSearch
    XLPackage
    HtmlAgilityPack
    CrystalDecisions_CrystalReports_engine
    WebServices
    ClientObjectModel
    Claims
    Standard
    ExecuteGroupBy
    ExecuteInnerJoin
    ExecuteInsert
    ExecuteSelect
    RegExp
    [In]
    Contains
End Enum
