' Shows progress for a long operation and exposes two public flags, Canceled and IsPaused, for
' other code to read. The Cancel and Pause buttons set these flags, and Load clears them.
' DefInstance hands out one shared form instance.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Friend Class frmStatusDialog
    Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmStatusDialog
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmStatusDialog
        Get
            ' A new form is built when none exists or the last one was disposed, so a closed
            ' dialog comes back fresh on the next access.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmStatusDialog()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal value As frmStatusDialog)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Public Canceled As Boolean
    Public IsPaused As Boolean

    Private Sub CancelButton_Renamed_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        ' Cancel only raises the flag and restyles the button. The form stays open until other
        ' code acts on Canceled.
        Canceled = True
        CancelButton_Renamed.Text = "Please wait for cancel"
        CancelButton_Renamed.ForeColor = System.Drawing.Color.Red
        CancelButton_Renamed.Font = VB6.FontChangeBold(CancelButton_Renamed.Font, True)
    End Sub

	Private Sub cmdPause_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPause.Click
		' The pause state is read from the button caption, so that text must stay exactly "Pause"
		' or the toggle breaks.
		If cmdPause.Text = "Pause" Then
			cmdPause.Text = "Resume"
			Me.Text = "Processing Paused."
			IsPaused = True
		Else
			cmdPause.Text = "Pause"
			Me.Text = "Processing..."
			IsPaused = False
		End If
	End Sub

	Private Sub frmStatusDialog_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Reopening clears the flags and the red Cancel styling, but not the bold font.
		Canceled = False
		IsPaused = False
        CancelButton_Renamed.Text = "Cancel"
        CancelButton_Renamed.ForeColor = System.Drawing.Color.Blue
    End Sub

    Private Sub lnkMinimize_ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkMinimize.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
End Class
