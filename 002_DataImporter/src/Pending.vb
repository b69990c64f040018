' Placeholders for open issues: each member below has the signature its callers need and an
' empty body, so that the program builds. Each issue moves its member into the module its
' callers and siblings name and deletes the placeholder here; this file goes with the last one.
Module Pending
    Public Sub processEclipseKeysPVT(ByRef qComments As Boolean, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)
    End Sub
    Public Sub processExtendedEclipseTable(ByRef zExt(,) As String, ByRef zSat(,) As String, ByRef zOther(,) As String, ByRef qOK As Boolean)
    End Sub
End Module
