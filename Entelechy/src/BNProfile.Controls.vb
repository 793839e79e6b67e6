' Declares the control fields of the BNProfile user control and exposes four profile text values
' as string properties. The fields hold labels grouped in TableLayoutPanel containers per product
' and mode, a tab page, an image list and two context menus. Each string property reads and writes
' the Text of a text box directly, so callers always see and change what the control currently
' shows. Nothing is cached, so the text boxes must exist before any property is used.
Option Explicit On 

Imports System.Windows.Forms

Partial Public Class BNProfile
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' WithEvents lets methods with a Handles clause on these fields receive their events, and
    ''' assigning a different control to a field moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents lblSSHRLadderLastGame As System.Windows.Forms.Label
    ''' <summary>
    ''' Each normal panel groups a title label with record, disconnect and last-game labels. The
    ''' ladder-style panels add rank and rating value labels and a high-rating label.
    ''' </summary>
    Friend WithEvents pnlW2BNNormal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblW2BNNormalTitle As System.Windows.Forms.Label
    Friend WithEvents lblW2BNNormalRecord As System.Windows.Forms.Label
    Friend WithEvents lblW2BNNormalDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblW2BNNormalLastGame As System.Windows.Forms.Label
    Friend WithEvents pnlW2BNLadder As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblW2BNLadderRankValue As System.Windows.Forms.Label
    Friend WithEvents lblW2BNLadderRank As System.Windows.Forms.Label
    Friend WithEvents lblW2BNLadderTitle As System.Windows.Forms.Label
    Friend WithEvents lblW2BNLadderRating As System.Windows.Forms.Label
    Friend WithEvents lblW2BNLadderRatingValue As System.Windows.Forms.Label
    Friend WithEvents lblW2BNLadderRatingHigh As System.Windows.Forms.Label
    Friend WithEvents lblW2BNLadderRecord As System.Windows.Forms.Label
    Friend WithEvents lblW2BNLadderDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblW2BNLadderLastGame As System.Windows.Forms.Label
    ''' <summary>
    ''' This panel's field name carries a doubled "l", unlike its sibling panels, so code that
    ''' refers to it must use this exact spelling.
    ''' </summary>
    Friend WithEvents pnllW2BNIRONLadder As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblW2BNIRONLadderRankValue As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONLadderTitle As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONLadderRatingValue As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONLadderRatingHigh As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONLadderRecord As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONLadderDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONLadderLastGame As System.Windows.Forms.Label
    Friend WithEvents pnlW2BNIRONNormal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblW2BNIRONNormalTitle As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONNormalRecord As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONNormalDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONNormalLastGame As System.Windows.Forms.Label
    Friend WithEvents pnlW2BNIRON As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblW2BNIRONRankValue As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONRank As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONTitle As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONRating As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONRatingValue As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONRatingHigh As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONRecord As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblW2BNIRONLastGame As System.Windows.Forms.Label
    ''' <summary>
    ''' The JSTR tab page holds its own normal and ladder panels, laid out the same way as the W2BN
    ''' ones.
    ''' </summary>
    Friend WithEvents tabJSTR As System.Windows.Forms.TabPage
    Friend WithEvents pnlJSTRNormal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblJSTRNormal As System.Windows.Forms.Label
    Friend WithEvents lblJSTRNormalRecord As System.Windows.Forms.Label
    Friend WithEvents lblJSTRNormalDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblJSTRNormalLastGame As System.Windows.Forms.Label
    Friend WithEvents pnlJSTRLadder As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblJSTRLadderRankValue As System.Windows.Forms.Label
    Friend WithEvents lblJSTRLadderRank As System.Windows.Forms.Label
    Friend WithEvents lblJSTRLadderTitle As System.Windows.Forms.Label
    Friend WithEvents lblJSTRLadderRating As System.Windows.Forms.Label
    Friend WithEvents lblJSTRLadderRatingValue As System.Windows.Forms.Label
    Friend WithEvents lblJSTRLadderRatingHigh As System.Windows.Forms.Label
    Friend WithEvents lblJSTRLadderRecord As System.Windows.Forms.Label
    Friend WithEvents lblJSTRLadderDisconnects As System.Windows.Forms.Label
    Friend WithEvents lblJSTRLadderLastGame As System.Windows.Forms.Label
    Friend WithEvents imlProducts As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Both menus use the older ContextMenu and MenuItem classes rather than ContextMenuStrip, so
    ''' their handlers attach to MenuItem.Click.
    ''' </summary>
    Friend WithEvents mnuAddress As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuOpenURL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopyURL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChatBox As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuRichText As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEmoticons As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' This is an auto-implemented property with a hidden backing field, and it is typed Object, so
    ''' its value needs a cast before panel members can be used.
    ''' </summary>
    Private Property pnlTeamList As Object

    ''' <summary>
    ''' The value passes straight through to and from txtSex.Text with no validation, trimming or
    ''' stored copy.
    ''' </summary>
    Public Property sSex As String
        Get
            Return txtSex.Text
        End Get
        Set(value As String)
            txtSex.Text = value
        End Set
    End Property
    ''' <summary>
    ''' The age is kept as text rather than a number, so empty or non-numeric input is stored as
    ''' given, and any caller that parses it must handle a failed parse.
    ''' </summary>
    Public Property sAge As String
        Get
            Return txtAge.Text
        End Get
        Set(value As String)
            txtAge.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Like the other properties, this reads and writes the text box on each access, so the result
    ''' reflects any edits made in the control.
    ''' </summary>
    Public Property sLocation As String
        Get
            Return txtLocation.Text
        End Get
        Set(value As String)
            txtLocation.Text = value
        End Set
    End Property
    ''' <summary>
    ''' The description round-trips unchanged through txtDescription.Text, so any length limit or
    ''' line handling comes from that control, not from this property.
    ''' </summary>
    Public Property sDescription As String
        Get
            Return txtDescription.Text
        End Get
        Set(value As String)
            txtDescription.Text = value
        End Set
    End Property

End Class
