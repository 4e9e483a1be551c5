' Holds a license's product, licensee details and validity period as plain settable strings, with
' no checks.
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class LicenseInfo
    Public Property product As String
    Public Property licenseeName As String
    Public Property licenseeEmail As String
    Public Property licenseeCompany As String
    ''' <summary>
    ''' Both validity bounds stay unparsed text, so nothing here checks their format or order.
    ''' </summary>
    Public Property validFrom As String
    Public Property validTo As String
End Class
