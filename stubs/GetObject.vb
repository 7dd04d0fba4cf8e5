' Stand-in for the Visual Basic runtime's GetObject, which fails here (no COM): EXCELSORT.vb and
' frmMain.vb import this namespace, so their GetObject(, "excel.application") calls come here.
Namespace Microsoft.Office.Interop
    Public Module RunningOffice
        ''' <summary>Answers the running stand-in whose ProgId is Class.</summary>
        Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
            Return CreateObject([Class])
        End Function
    End Module
End Namespace
