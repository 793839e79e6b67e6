Imports Entelechy

' MessageFrame.MsgBox: the message box laid over a form, as frmAccountOptions and the chess board show it.
Public Class MessageFrameTests

    Private Class HostForm
        Inherits Form
    End Class

    ''' <summary>Shows a MsgBox on a form and, once it waits, does Act with the frame and its box.</summary>
    Private Shared Function Ask(ByVal Style As MsgBoxStyle, ByVal Act As Action(Of MessageFrame, GroupBox)) As MsgBoxResult
        Using frm As New HostForm, mf As New MessageFrame
            frm.Show()
            frm.BeginInvoke(Sub() Act(mf, frm.Controls.OfType(Of GroupBox).Single()))
            Return mf.MsgBox(frm, "Sure?", Style, "Title")
        End Using
    End Function

    Private Shared Function Click(ByVal Name As String) As Action(Of MessageFrame, GroupBox)
        Return Sub(mf, box) box.Controls.Find(Name, True).OfType(Of Button).Single().PerformClick()
    End Function

    <Fact>
    Public Sub MsgBoxReturnsTheClickedButtonsResult()
        Assert.Equal(MsgBoxResult.No, Ask(MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Click("cmdNo")))
        Assert.Equal(MsgBoxResult.Ok, Ask(MsgBoxStyle.OkOnly, Click("cmdOK")))
        Assert.Equal(MsgBoxResult.Ignore, Ask(MsgBoxStyle.AbortRetryIgnore, Click("cmdIgnore")))
        Assert.Equal(MsgBoxResult.Retry, Ask(MsgBoxStyle.RetryCancel, Click("cmdRetry")))
    End Sub

    <Fact>
    Public Sub DisposeDuringTheWaitReturnsCancel()
        Assert.Equal(MsgBoxResult.Cancel, Ask(MsgBoxStyle.YesNo, Sub(mf, box) mf.Dispose()))
    End Sub

End Class
