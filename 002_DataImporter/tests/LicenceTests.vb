Imports System.Reflection
Imports Xunit

Public Class LicenceTests
    ''' <summary>
    ''' The start refuses without a licence: CheckLicense on the program's own form goes through
    ''' the real wrapper to the stand-in library, which refuses, and returns qOK False.
    ''' </summary>
    <Fact>
    Public Sub CheckLicenseRefusesWithoutLicence()
        Using form As New frmECL()
            Dim args As Object() = {True}
            GetType(frmECL).GetMethod("CheckLicense", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
            Assert.False(CBool(args(0)))
        End Using
    End Sub
End Class
