Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The program as its user starts it: BradalinMainForm.Main on a thread of its own, in the
''' prepared working folder, on the test display. Tests act on the window through OnWindow, on
''' the window's thread.
''' </summary>
Public Class MainWindowFixture
	Implements IDisposable

	Public ReadOnly Window As dorsario.BradalinMainForm
	Private mThread As Thread

	Public Sub New()
		EnsureDisplay()
		PrepareProgramFolder()
		mThread = New Thread(AddressOf dorsario.BradalinMainForm.Main)
		mThread.SetApartmentState(ApartmentState.STA)
		mThread.IsBackground = True
		mThread.Start()
		Window = WaitFor(Function() If(dorsario.BradalinMainForm.DorsarioMainForm IsNot Nothing AndAlso dorsario.BradalinMainForm.DorsarioMainForm.Visible, dorsario.BradalinMainForm.DorsarioMainForm, Nothing), 60)
		Assert.NotNull(Window)
	End Sub

	''' <summary>
	''' Runs uAction on the window's thread. A call that does not come back within a minute (a
	''' window that a test left open holds it) fails the test instead of stopping the run.
	''' </summary>
	Public Function OnWindow(Of T)(ByVal uAction As Func(Of T)) As T
		If Not Window.InvokeRequired Then Return uAction()
		Return CType(EndCall(Window.BeginInvoke(uAction)), T)
	End Function

	''' <summary>
	''' Waits for a call started with BeginInvoke on the window and returns its result.
	''' </summary>
	Public Function EndCall(ByVal uCall As IAsyncResult) As Object
		Assert.True(uCall.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(1)), "the window's thread did not finish a call within a minute")
		Return Window.EndInvoke(uCall)
	End Function

	Public Sub OnWindow(ByVal uAction As Action)
		OnWindow(Function()
					 uAction()
					 Return True
				 End Function)
	End Sub

	''' <summary>
	''' The window ignores list choices while another window is active, as after a dialog until
	''' the window manager gives the focus back.
	''' </summary>
	Public Sub WaitUntilActive()
		WaitFor(Function() If(OnWindow(Function() Form.ActiveForm Is Window), "", Nothing))
	End Sub

	''' <summary>
	''' A window left open before (a message, a result) is closed as its user closes it, and the
	''' main window is active again.
	''' </summary>
	Public Sub CloseOtherWindows()
		OnWindow(Sub()
					 For Each lOpen As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot Window AndAlso f.Visible).ToList()
						 lOpen.Close()
					 Next
					 Window.Activate()
				 End Sub)
		WaitUntilActive()
	End Sub

	''' <summary>
	''' Waits until uCondition gives a value other than Nothing, at most uSeconds.
	''' </summary>
	Public Shared Function WaitFor(Of T As Class)(ByVal uCondition As Func(Of T), Optional ByVal uSeconds As Integer = 10) As T
		Dim lEnd As Date = Now.AddSeconds(uSeconds)
		While Now < lEnd
			Dim lValue As T = Nothing
			Try
				lValue = uCondition()
			Catch
			End Try
			If lValue IsNot Nothing Then Return lValue
			Thread.Sleep(100)
		End While
		Return Nothing
	End Function

	''' <summary>
	''' Waits for an open form other than the main window with a button of the given text and
	''' clicks it: answers a message box or a dialog the way its user does. Returns the form's text.
	''' </summary>
	Public Function Answer(ByVal uButtonText As String, Optional ByVal uSeconds As Integer = 10) As String
		Dim lButton As Button = WaitFor(Function() OnWindow(Function() FindButton(uButtonText)), uSeconds)
		Assert.True(lButton IsNot Nothing, "no dialog with a button '" & uButtonText & "'")
		Return OnWindow(Function()
							Dim lText As String = lButton.FindForm().Text
							lButton.PerformClick()
							Return lText
						End Function)
	End Function

	''' <summary>
	''' Keys and clicks as the user gives them on the window's display (xdotool), to the focused window.
	''' </summary>
	Public Sub PressKeys(ByVal uArguments As String)
		XDoTool(Environment.GetEnvironmentVariable("DISPLAY"), uArguments)
	End Sub

	''' <summary>
	''' Answers the open form uForm on the display as the user does (xdotool): a click in the middle
	''' of its button uButtonText, or uKey pressed. Waits for the form to close and returns its text.
	''' </summary>
	Public Function AnswerOnDisplay(ByVal uForm As Form, ByVal uButtonText As String, Optional ByVal uKey As String = Nothing) As String
		Dim lButton As Button = OnWindow(Function() FindButtonIn(uForm, uButtonText))
		Assert.True(lButton IsNot Nothing, "no button '" & uButtonText & "'")
		Dim lText As String = OnWindow(Function() uForm.Text)
		Dim lCentre As Drawing.Point = OnWindow(Function() lButton.PointToScreen(New Drawing.Point(lButton.Width \ 2, lButton.Height \ 2)))
		PressKeys(If(uKey Is Nothing, "mousemove " & lCentre.X & " " & lCentre.Y & " click 1", "key " & uKey))
		Assert.True(WaitFor(Function() If(OnWindow(Function() uForm.Visible), Nothing, "")) IsNot Nothing, "'" & lText & "' still open after " & If(uKey, "a click on " & uButtonText))
		Return lText
	End Function

	Private Function FindButton(ByVal uText As String) As Button
		For Each lForm As Form In Application.OpenForms
			If lForm IsNot Window AndAlso lForm.Visible Then
				Dim lButton As Button = FindButtonIn(lForm, uText)
				If lButton IsNot Nothing Then Return lButton
			End If
		Next
		Return Nothing
	End Function

	Private Shared Function FindButtonIn(ByVal uParent As Control, ByVal uText As String) As Button
		For Each lControl As Control In uParent.Controls
			If TypeOf lControl Is Button AndAlso lControl.Text.Replace("&", "") = uText Then Return CType(lControl, Button)
			Dim lFound As Button = FindButtonIn(lControl, uText)
			If lFound IsNot Nothing Then Return lFound
		Next
		Return Nothing
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
	End Sub
End Class

<CollectionDefinition("main window")>
Public Class MainWindowCollection
	Implements ICollectionFixture(Of MainWindowFixture)
End Class
