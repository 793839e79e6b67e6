Partial Class BNProfile
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents txtDescription As System.Windows.Forms.RichTextBox
    Friend WithEvents gwDescription As Entelechy.GeckoChat
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtLocation As System.Windows.Forms.RichTextBox
    Friend WithEvents gwLocation As Entelechy.GeckoChat
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents txtSex As System.Windows.Forms.RichTextBox
    Friend WithEvents gwSex As Entelechy.GeckoChat
    Friend WithEvents lblSex As System.Windows.Forms.Label
    Friend WithEvents txtAge As System.Windows.Forms.RichTextBox
    Friend WithEvents gwAge As Entelechy.GeckoChat
    Friend WithEvents lblAge As System.Windows.Forms.Label
    Friend WithEvents pnlProfile As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlInfo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tbsRecord As System.Windows.Forms.TabControl
    Friend WithEvents tabSTAR As System.Windows.Forms.TabPage
    Friend WithEvents tabSEXP As System.Windows.Forms.TabPage
    Friend WithEvents tabW2BN As System.Windows.Forms.TabPage
    Friend WithEvents lblSTARLadderTitle As System.Windows.Forms.Label
    Friend WithEvents tabW2BNIRON As System.Windows.Forms.TabPage
    Friend WithEvents pnlSTARLadder As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSTARLadderRank As System.Windows.Forms.Label
    Friend WithEvents lblSTARLadderRating As System.Windows.Forms.Label
    Friend WithEvents lblSTARLadderRatingValue As System.Windows.Forms.Label
    Friend WithEvents pnlSTARNormal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSTARNormalTitle As System.Windows.Forms.Label
    Friend WithEvents lblSTARNormalRecord As System.Windows.Forms.Label
    Friend WithEvents lblSTARNormalDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblSTARNormalLastGame As System.Windows.Forms.Label
    Friend WithEvents lblSTARLadderRankValue As System.Windows.Forms.Label
    Friend WithEvents lblSTARLadderRatingHigh As System.Windows.Forms.Label
    Friend WithEvents lblSTARLadderRecord As System.Windows.Forms.Label
    Friend WithEvents lblSTARLadderDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblSTARLadderLastGame As System.Windows.Forms.Label
    Friend WithEvents pnlSEXPNormal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSEXPNormalTitle As System.Windows.Forms.Label
    Friend WithEvents lblSEXPNormalRecord As System.Windows.Forms.Label
    Friend WithEvents lblSEXPNormalDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblSEXPNormalLastGame As System.Windows.Forms.Label
    Friend WithEvents pnlSEXPLadder As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSEXPLadderRankValue As System.Windows.Forms.Label
    Friend WithEvents lblSEXPLadderRank As System.Windows.Forms.Label
    Friend WithEvents lblSEXPLadderTitle As System.Windows.Forms.Label
    Friend WithEvents lblSEXPLadderRating As System.Windows.Forms.Label
    Friend WithEvents lblSEXPLadderRatingValue As System.Windows.Forms.Label
    Friend WithEvents lblSEXPLadderRatingHigh As System.Windows.Forms.Label
    Friend WithEvents lblSEXPLadderRecord As System.Windows.Forms.Label
    Friend WithEvents lblSEXPLadderDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblSEXPLadderLastGame As System.Windows.Forms.Label
    Friend WithEvents tabSSHR As System.Windows.Forms.TabPage
    Friend WithEvents pnlSSHRNormal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSSHRNormalTitle As System.Windows.Forms.Label
    Friend WithEvents lblSSHRNormalRecord As System.Windows.Forms.Label
    Friend WithEvents lblSSHRNormalDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblSSHRNormalLastGame As System.Windows.Forms.Label
    Friend WithEvents pnlSSHRLadder As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSSHRLadderRankValue As System.Windows.Forms.Label
    Friend WithEvents lblSSHRLadderRank As System.Windows.Forms.Label
    Friend WithEvents lblSSHRLadderTitle As System.Windows.Forms.Label
    Friend WithEvents lblSSHRLadderRating As System.Windows.Forms.Label
    Friend WithEvents lblSSHRLadderRatingValue As System.Windows.Forms.Label
    Friend WithEvents lblSSHRLadderRatingHigh As System.Windows.Forms.Label
    Friend WithEvents lblSSHRLadderRecord As System.Windows.Forms.Label
    Friend WithEvents lblSSHRLadderDisconnects As System.Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private ResMan As New Resources.ResourceManager("Entelechy.BNProfile", GetType(BNProfile).Assembly)

End Class
