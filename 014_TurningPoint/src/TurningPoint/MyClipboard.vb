Imports System.Drawing.Imaging
Imports System.Threading

Namespace TurningPoint

	Public Class MyClipboard
		Dim oCurObj As Object

		'In certain threadings models the getclipboard(copytoclipboard) method cannot be called directly because the threading model is marked as
		' MTA, These 2 methods handle this issue
		Public Function GetFromProxy() As String
			Dim InstanceThread As Thread = New Thread(AddressOf GetFrom)
			' Clipboard calls need an STA thread, and the caller's thread may be MTA.
			InstanceThread.SetApartmentState(ApartmentState.STA)

			'Start the thread:
			InstanceThread.Start()
			' Join ensures the worker has set oCurObj before it is returned.
			InstanceThread.Join()

			Return oCurObj
		End Function

		Public Sub CopyToProxy(ByVal o As Object)
			oCurObj = o
			Dim InstanceThread As Thread = New Thread(AddressOf CopyTo)
			InstanceThread.SetApartmentState(ApartmentState.STA)

			'Start the thread:
			InstanceThread.Start()
			Do
			Loop While InstanceThread.IsAlive
			InstanceThread.Join()
		End Sub

		'Get data from clipboard and it to current object
		Public Sub GetFrom()
			Dim ClipData As DataObject = Clipboard.GetDataObject
			oCurObj = ClipData.GetData(DataFormats.Text)
		End Sub

		Public Sub CopyTo()
			' True keeps the data on the clipboard after this process exits.
			Clipboard.SetDataObject(oCurObj, True)
		End Sub
	End Class


End Namespace
