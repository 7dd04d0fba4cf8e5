Imports System
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
	
''' <summary>
'''   The object for implementing an Add-in.
'''		</summary>
<GuidAttribute("3302510F-3F3D-412F-8A8D-8555E6AE12F3"), ProgIdAttribute("MySorting.Connect")> _
Partial Public Class Connect
	Implements Extensibility.IDTExtensibility2

	''' <summary>
	''' WithEvents lets the Handles clause on MyButton_Click receive clicks.
	''' </summary>
	Private WithEvents MyButton As CommandBarButton
	Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements _
					Extensibility.IDTExtensibility2.OnAddInsUpdate
	End Sub
	Dim applicationObject As Object
	Dim addInInstance As Object
	'''<summary>Implements the OnConnection method of the _
	'''   Extensibility.IDTExtensibility2 interface.
	'''   Receives notification that the Add-in is being loaded.</summary>
	'''<param name='application'>
	'''  ApplicationObject: the host application passed as an object.</param>
	'''<param name='connectMode'>ConnectMode: .</param>
	'''<param name='addInInst'>AddIn: What AddIn this is.</param>
	'''<param name='custom'>Custom: Any custom data.</param>
	Public Sub OnConnection(ByVal application As Object, _
	ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, _
	ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
		applicationObject = application
		addInInstance = addInInst
		' The host raises OnStartupComplete only for add-ins loaded at startup, so when loaded
		' later this calls it directly to finish setup.
		If connectMode <> Extensibility.ext_ConnectMode.ext_cm_Startup Then
			OnStartupComplete(custom)
		End If
	End Sub
    Private Sub MyButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles MyButton.Click
		' Shell gives the tool the host's current directory, so it is set to the install folder
		' first. This change is process-wide, and it throws if the folder is missing.
		System.IO.Directory.SetCurrentDirectory ("C:\Program Files\Common Files\Microsoft Shared\Tordaro")
		' Late-bound; only exact host names start a tool, and other hosts do nothing.
		If applicationObject.name = "Microsoft Word" Then
			Shell("C:\Program Files\Common Files\Microsoft Shared\Tordaro\Wsorting.exe", AppWinStyle.NormalFocus)
		ElseIf applicationObject.name = "Microsoft Excel" Then
			Shell("C:\Program Files\Common Files\Microsoft Shared\Tordaro\ESorting.exe", AppWinStyle.NormalFocus)
		End If
    End Sub
End Class
