Imports System
Imports System.Windows.Forms

''' <summary>
''' Lets a raw integer window handle serve as the owner window for dialogs and message boxes.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class HWNDWrapper
	Implements System.Windows.Forms.IWin32Window
	' Declare a hWnd to store the newly created integer window handle.
	private mintptrWindowsHandle as IntPtr

	' Use this method to create a .NET object that can masquerade
	' as an IWin32Window object; the pointer eConstructor parameter
	' should be derived from My.Forms.MainForm.hWnd.
	Public Sub New(intHWND as Integer)
		MyBase.New()
		' The Integer handle is widened to IntPtr as required by IWin32Window.Handle.
		mintptrWindowsHandle = new System.IntPtr(intHWND)
	End Sub

	Public ReadOnly Property Handle() as System.IntPtr _
		Implements System.Windows.Forms.IWin32Window.Handle
		Get
			' Put the private member object, a pointer to the window handle,
			' into the Handle property's return value.
			Return mintptrWindowsHandle
		End Get
	End Property
End Class
