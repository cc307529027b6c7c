<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLohnEx1
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ctlStundenWeitereOK As System.Windows.Forms.CheckBox
	Public WithEvents ctlStdBasisOK As System.Windows.Forms.CheckBox
	Public WithEvents ctlVWLOK As System.Windows.Forms.CheckBox
	Public WithEvents ctlLohnartenOK As System.Windows.Forms.CheckBox
	Public WithEvents ctlLohnOK As System.Windows.Forms.CheckBox
	Public WithEvents ctlStammOK As System.Windows.Forms.CheckBox
	Public WithEvents ctlFomatWindows As System.Windows.Forms.RadioButton
	Public WithEvents ctlFormatUnix As System.Windows.Forms.RadioButton
	Public WithEvents ctlFormatWebOpti As System.Windows.Forms.RadioButton
	Public WithEvents ctlFormat As System.Windows.Forms.GroupBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents ctlMsg As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents ctlDatensätze1 As System.Windows.Forms.Label
	Public WithEvents ctlFil1 As System.Windows.Forms.Label
	Public WithEvents ctlNA1 As System.Windows.Forms.RadioButton
	Public WithEvents ctlNA2 As System.Windows.Forms.RadioButton
	Public WithEvents ctlNA3 As System.Windows.Forms.RadioButton
	Public WithEvents ctlNeuanlage As System.Windows.Forms.GroupBox
	Public WithEvents ctlProtokoll As System.Windows.Forms.ComboBox
	Public WithEvents ctlDatensätze As System.Windows.Forms.TextBox
	Public WithEvents ctlFil As System.Windows.Forms.TextBox
	Public WithEvents ctlOutput As System.Windows.Forms.Button
	Public WithEvents ctlStImpProc As System.Windows.Forms.Button
	Public WithEvents ctlStammTest As System.Windows.Forms.Button
	Public WithEvents ctlStammImpFile As System.Windows.Forms.TextBox
	Public WithEvents ctlStImpFileSel As System.Windows.Forms.Button
	Public WithEvents ctlStamm1 As System.Windows.Forms.RadioButton
	Public WithEvents ctlStamm2 As System.Windows.Forms.RadioButton
	Public WithEvents __SSTab1_1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents ctlDatensätzeLA As System.Windows.Forms.TextBox
	Public WithEvents ctlLAImpProc As System.Windows.Forms.Button
	Friend WithEvents UpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ctlUpdateCheck As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
	Friend WithEvents ctlSVNrCheck As System.Windows.Forms.Button
	Friend WithEvents ctlSVNr As System.Windows.Forms.TextBox
#End Region
End Class
