Imports Microsoft.Office.Core

Partial Public Class Connect
	'''<summary>Puts the add-in's button on the host's Standard command bar.</summary>
	Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
		Dim commandBars As CommandBars = applicationObject.CommandBars
		MyButton = commandBars("Standard").Controls.Add(1)
		MyButton.Caption = "Khmer Sort"
	End Sub

	'''<summary>Takes the button off the command bar.</summary>
	Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
		MyButton.Delete()
		MyButton = Nothing
	End Sub

	'''<summary>The host unloads the add-in: unless the host is shutting down, OnBeginShutdown has
	'''   not taken the button off yet.</summary>
	Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
		If RemoveMode <> Extensibility.ext_DisconnectMode.ext_dm_HostShutdown Then
			OnBeginShutdown(custom)
		End If
		applicationObject = Nothing
		addInInstance = Nothing
	End Sub
End Class
