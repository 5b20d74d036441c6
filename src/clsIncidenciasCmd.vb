' Exposes a GeoMedia command under a ProgId that opens a dialog form. Initialize must run first:
' it stores the host application in the module-wide gobjGeoApp and the view listeners in a field.
' Activate then shows the single form instance modally, centered on screen. Terminate releases
' both COM references and then forces a garbage collection.
Imports System.Windows.Forms

Module modIncidencias

	Public gobjGeoApp As Object

	''' <summary>
	''' Fields follow the Win32 RECT order of left, top, right, bottom, so GetWindowRect can fill
	''' this structure by reference.
	''' </summary>
	Public Structure RectType
		Dim iLeft As Integer
		Dim iTop As Integer
		Dim iright As Integer
		Dim ibottom As Integer
	End Structure

	Public Const HELP_CONTEXT As Short = &H1S

       Public Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RectType) As Integer

       Public Declare Function WinHelp Lib "user32" Alias "WinHelpA" (ByVal hwnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer

	Public Sub Main_Renamed()

	End Sub

End Module


<System.Runtime.InteropServices.ProgId("GeoMediaCommand.Incidencias")> _
Public Class Incidencias

	Inherits System.Object

	Private mobjGeoViewListeners As Intergraph.GeoMedia.PCmdMgr.GMViewListeners
	''' <summary>
	''' Created along with the command object, so every Activate shows this same form instance.
	''' </summary>
	Private frmIncidencias As frmIncidencias = New frmIncidencias


#Region "IGMAddIn Interface Implementation"

	Public Sub Terminate()
		If (gobjGeoApp IsNot Nothing) Then
			Runtime.InteropServices.Marshal.ReleaseComObject(gobjGeoApp)
		End If
		If (Me.mobjGeoViewListeners IsNot Nothing) Then
			Runtime.InteropServices.Marshal.ReleaseComObject(Me.mobjGeoViewListeners)
		End If
		GC.Collect()
		GC.WaitForPendingFinalizers()
	End Sub

	Public ReadOnly Property IsDone() As Boolean
		Get
		End Get
	End Property

	Public Sub Initialize(ByVal objApplication As Object, ByVal objViewListeners As Object)
		gobjGeoApp = objApplication
           mobjGeoViewListeners = objViewListeners
	End Sub
#End Region

#Region "IGMCommand Interface Implementation"

	Public Sub Activate()
		frmIncidencias.StartPosition = FormStartPosition.CenterScreen
           frmIncidencias.ShowDialog()
	End Sub
#End Region

End Class
