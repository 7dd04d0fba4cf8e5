' Stand-in for the Office command bars (no Office interop is served here), with only the members
' that Connect uses, and for the Visual Basic runtime's Shell, which cannot start
' "C:\Program Files\...\Wsorting.exe" here: Connect.vb imports this namespace, so its Shell calls
' come here.
Imports System.Diagnostics
Imports System.IO

Namespace Microsoft.Office.Core

    ''' <summary>A host's command bars by name; each host has a "Standard" bar.</summary>
    Public Class CommandBars
        Private ReadOnly bars As New Dictionary(Of String, CommandBar) From {{"Standard", New CommandBar}}

        Default Public ReadOnly Property Item(ByVal name As Object) As CommandBar
            Get
                Return bars(CStr(name))
            End Get
        End Property
    End Class

    Public Class CommandBar
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Class CommandBarControls
        Private ReadOnly buttons As New List(Of CommandBarButton)

        ''' <summary>Adds a button (the only control type here) at the end of the bar.</summary>
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarButton
            Dim button As New CommandBarButton(Me)
            buttons.Add(button)
            Return button
        End Function

        Default Public ReadOnly Property Item(ByVal index As Object) As CommandBarButton
            Get
                Return buttons(CInt(index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return buttons.Count
            End Get
        End Property

        Friend Sub Remove(ByVal button As CommandBarButton)
            buttons.Remove(button)
        End Sub
    End Class

    Public Class CommandBarButton
        Private ReadOnly bar As CommandBarControls
        Public Property Caption As String
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Friend Sub New(ByVal controls As CommandBarControls)
            bar = controls
        End Sub

        ''' <summary>Clicks the button.</summary>
        Public Sub Execute()
            Dim cancelDefault As Boolean = False
            RaiseEvent Click(Me, cancelDefault)
        End Sub

        Public Sub Delete(Optional ByVal Temporary As Object = Nothing)
            bar.Remove(Me)
        End Sub
    End Class

    Public Module Programs
        ''' <summary>
        ''' Starts the program at the Windows path PathName, which MONO_IOMAP=all resolves in the
        ''' host's folder ("C:/Program Files/..." there), and answers its process id.
        ''' </summary>
        Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
            Dim program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, PathName.Replace("\"c, "/"c))
            Return Process.Start(New ProcessStartInfo(program) With {.UseShellExecute = False}).Id
        End Function
    End Module

End Namespace
