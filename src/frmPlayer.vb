' The partial form class declares the player window's controls and its form-level state, and
' supplies the constructor and disposal. The constructor builds the controls through
' InitializeComponent. Dispose releases the components container before the base form. Each
' control field is declared WithEvents, so handler methods with Handles clauses attach to
' whichever instance the field holds. The Dim fields below are private state that starts at the
' defaults set here and lasts for the form's lifetime.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPlayer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first because every WithEvents control field is Nothing until
    ''' it assigns them, so any code in New that touches a control has to come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is True only for an explicit Dispose call, and only then are managed
            ' components released; components stays Nothing when the form holds no container-owned
            ' component, hence the check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally ensures the base Form still frees its window and handles even if
            ' disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Reassigning any of these WithEvents fields detaches the Handles-bound handlers from the old
    ''' control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton2 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowLibraryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ComboGlobalPresets As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSplitButton2 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SaveAsNewPresetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents VuMeterMusic As EvdeTra.VUMeter_UserCtrl
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents VuMeterVoice As EvdeTra.VUMeter_UserCtrl
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers may update the VU meters
    ''' and labels directly, without Invoke.
    ''' </summary>
    Friend WithEvents TimerRMSLevel As System.Windows.Forms.Timer
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TrkBarVolume As System.Windows.Forms.TrackBar
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBoxRecMap As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents PbMicX1 As EvdeTra.pbMicX
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ChkMicMute As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents HScrMicLevel As System.Windows.Forms.HScrollBar
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearRecordedDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerWelcome As System.Windows.Forms.Timer

    ''' <summary>
    ''' A class-level Dim is Private; these three start as position 0 with neither playback nor
    ''' recording active.
    ''' </summary>
    Dim CurTimePos As Double = 0
    Dim IsPlaying As Boolean = False
    Dim IsRecording As Boolean = False

    ''' <summary>
    ''' With no initializer, a Boolean field is False, so both dialog results read as not confirmed
    ''' until code sets them.
    ''' </summary>
    Dim SaveFileDialog1_OkPressed As Boolean
    Dim OpenFileDialog1_OkPressed As Boolean
    ''' <summary>
    ''' This is an Integer count rather than a Boolean, so it starts at zero and can hold values
    ''' above one.
    ''' </summary>
    Dim HScrollBar1_LockCounter As Integer = 0
    ''' <summary>
    ''' The field is Nothing until code assigns a frmConfig instance, so any use must allow for
    ''' that.
    ''' </summary>
    Dim frmConfigOBJ As frmConfig

    Dim LockSoloCheckbox As Boolean = False   'Turn True if cross-checkbox unchecking

    Dim ExportDialogShown As Boolean

    ''' <summary>
    ''' The field holds Nothing until it is first assigned, so code that reads it must handle the
    ''' case where no earlier tab has been recorded.
    ''' </summary>
    Dim prevTabPage As TabPage

    ''' <summary>
    ''' The flag starts False and lasts between handler calls, because it is a form field rather
    ''' than a local.
    ''' </summary>
    Dim LockMicStatusChange As Boolean = False

End Class
