Namespace License

''' <summary>
''' Plain data holder describing which scope, account type and membership date a license covers.
''' </summary>
Public Class garleDorLicense

    Public Enum EnumLicenseAccountType
        Any = 0
        Practice = 1
        ''' <summary>
        ''' No member has the value 2, so Live is 3.
        ''' </summary>
        Live = 3
    End Enum


    Public Enum EnumLicenseScope
        All = 0
        Custom_License = 1
        MemberShip_Date_based = 2
        Practice = 10
        ActiveTrader = 20
        Vision = 40
        Robot = 50
        Advisor = 60
        TradePit = 70
    End Enum

    Public Enum EnumLicenseScopeRange
        NA = 0
        ''' <summary>
        ''' Takes its value from EnumLicenseAccountType.Practice, so Greater_Than equals 1.
        ''' </summary>
        Greater_Than = EnumLicenseAccountType.Practice
        Less_Than = 2
        Equal_To = 3
        At_Least = 4
    End Enum

    Public Property CustomLicenseFlag As String
    Public Property LicenseScope As EnumLicenseScope
    Public Property LicenseScopeRange As EnumLicenseScopeRange
    Public Property LicenseMinimumAccountType As EnumLicenseAccountType
    Public Property MemberShipDatePivot As Date
    Public Property SerialNumber As String
    Public Property UserID As String

End Class

End Namespace
