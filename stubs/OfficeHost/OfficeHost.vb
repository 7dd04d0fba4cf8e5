' Stand-in for the Office host (Word or Excel) loading the MySorting add-in, the part that the
' real host plays: it creates the application's stand-in on the document, loads Connect, clicks the
' button that the add-in put on its command bar and, when told, shuts the add-in down. It runs in
' its output folder, which the build fills with the add-in's install layout.
'   OfficeHost Word DOCUMENT
'   OfficeHost Excel WORKBOOK SELECTION
Imports Extensibility

Module OfficeHost
    Sub Main(ByVal args() As String)
        Dim app As Object
        If args(0) = "Word" Then
            Environment.SetEnvironmentVariable("WORD_DOCUMENT", IO.Path.GetFullPath(args(1)))
            app = New Microsoft.Office.Interop.Word.Application
        Else
            Environment.SetEnvironmentVariable("EXCEL_WORKBOOK", IO.Path.GetFullPath(args(1)))
            Environment.SetEnvironmentVariable("EXCEL_SELECTION", args(2))
            app = New Microsoft.Office.Interop.Excel.Application
        End If
        Dim addIn As IDTExtensibility2 = New MySorting.Connect
        Dim custom As Array = New Object() {}
        addIn.OnConnection(app, ext_ConnectMode.ext_cm_AfterStartup, addIn, custom)
        app.CommandBars("Standard").Controls(1).Execute()
        Console.WriteLine("The add-in's button was clicked. Press Enter to shut the host down.")
        Console.ReadLine()
        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub
End Module
