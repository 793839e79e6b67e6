Partial Public Class frmAccountOptions
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtHomeChannel As System.Windows.Forms.TextBox
    Friend WithEvents pnlPassword As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdPassToggle As System.Windows.Forms.Button
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents pnlProfileName As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtProfile As System.Windows.Forms.TextBox
    Friend WithEvents chkProfileName As System.Windows.Forms.CheckBox
    Friend WithEvents lblHome As System.Windows.Forms.Label
    Friend WithEvents fraConnection As System.Windows.Forms.GroupBox
    Friend WithEvents pnlConnection As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlEXPKey As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdDelExp As System.Windows.Forms.Button
    Friend WithEvents cmdNewExp As System.Windows.Forms.Button
    Friend WithEvents cmbEXPKey As System.Windows.Forms.ComboBox
    Friend WithEvents pnlCDKey As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlChat As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlAway As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlLines As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkEmoticons As System.Windows.Forms.CheckBox
    Friend WithEvents txtPing As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAds As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoConnect As System.Windows.Forms.CheckBox
    Friend WithEvents optSOCKS5 As System.Windows.Forms.RadioButton
    Friend WithEvents optSOCKS4 As System.Windows.Forms.RadioButton
    Friend WithEvents optHTTP As System.Windows.Forms.RadioButton
    Friend WithEvents cmbProxyPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlProxyLogin As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblProxyUser As System.Windows.Forms.Label
    Friend WithEvents txtProxyUser As System.Windows.Forms.TextBox
    Friend WithEvents lblProxyPass As System.Windows.Forms.Label
    Friend WithEvents txtProxyPass As System.Windows.Forms.TextBox
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents chkReconnect As System.Windows.Forms.CheckBox
    Friend WithEvents pnlReconnect As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblDefaultReconnectS As System.Windows.Forms.Label
    Friend WithEvents cmbDefaultReconnect As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlUI As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tabIdle As System.Windows.Forms.TabPage
    Friend WithEvents fraIdle As System.Windows.Forms.GroupBox
    Friend WithEvents pnlIdle As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lstVars2 As System.Windows.Forms.ListBox
    Friend WithEvents pnlIdleText As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents optIdleText As System.Windows.Forms.RadioButton
    Friend WithEvents txtIdleText As System.Windows.Forms.TextBox
    Friend WithEvents lblIdleText As System.Windows.Forms.Label
    Friend WithEvents optIdleSong As System.Windows.Forms.RadioButton
    Friend WithEvents lblIdleSong As System.Windows.Forms.Label
    Friend WithEvents optIdleVer As System.Windows.Forms.RadioButton
    Friend WithEvents lblIdleVer As System.Windows.Forms.Label
    Friend WithEvents optIdleUptime As System.Windows.Forms.RadioButton
    Friend WithEvents lblIdleUptime As System.Windows.Forms.Label
    Friend WithEvents lstVars As System.Windows.Forms.ListBox
    Friend WithEvents chkIdle As System.Windows.Forms.CheckBox
    Friend WithEvents tmrIdleExample As System.Windows.Forms.Timer
    Friend WithEvents chkEXPKey As System.Windows.Forms.CheckBox

End Class
