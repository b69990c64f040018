' Stand-in for System.DirectoryServices.AccountManagement, which Mono does not have. It holds
' only what Sendback.vb calls. There is no directory service here, so UserPrincipal.Current
' fails, as it does on a machine outside a domain, and the caller falls back to no address.
Namespace System.DirectoryServices.AccountManagement
    Public Class UserPrincipal
        Public Property EmailAddress As String

        Public Shared ReadOnly Property Current As UserPrincipal
            Get
                Throw New InvalidOperationException("No directory service is available.")
            End Get
        End Property
    End Class
End Namespace
