Partial Friend Class frmLohnEx1
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents ctlLATest As System.Windows.Forms.Button
	Public WithEvents ctlLAImpFile As System.Windows.Forms.TextBox
	Public WithEvents ctlLAImpFileSel As System.Windows.Forms.Button
	Public WithEvents __SSTab1_1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents ctlAbrechnen As System.Windows.Forms.Button
	Public WithEvents ctlStdInJahr As System.Windows.Forms.TextBox
	Public WithEvents ctlStdInMonat As System.Windows.Forms.TextBox
	Public WithEvents ctlStdFil As System.Windows.Forms.TextBox
	Public WithEvents ctlStdVerarbeiten As System.Windows.Forms.Button
	Public WithEvents ctlStdImpProc As System.Windows.Forms.Button
	Public WithEvents ctlDatensätzeStd As System.Windows.Forms.TextBox
	Public WithEvents ctlStdTest As System.Windows.Forms.Button
	Public WithEvents ctlStdImpFile As System.Windows.Forms.TextBox
	Public WithEvents ctlStdImpFileSel As System.Windows.Forms.Button
	Public WithEvents StdOptionOne As System.Windows.Forms.RadioButton
	Public WithEvents StdOptionTwo As System.Windows.Forms.RadioButton
	Public WithEvents ExKomplett As System.Windows.Forms.RadioButton
	Public WithEvents ExIRMAZ As System.Windows.Forms.RadioButton
	Public WithEvents ctlInhalt As System.Windows.Forms.GroupBox
	Public WithEvents __SSTab1_1_TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents ctlDatensätzeVWL As System.Windows.Forms.TextBox
	Public WithEvents ctlVWLFil As System.Windows.Forms.TextBox
	Public WithEvents ctlVWLImpProc As System.Windows.Forms.Button
	Public WithEvents ctlVWLTest As System.Windows.Forms.Button

	Public WithEvents ctlVWLImpFile As System.Windows.Forms.TextBox
	Public WithEvents ctlVWLImpFileSel As System.Windows.Forms.Button
	Public WithEvents __SSTab1_1_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents ctlSAbr As System.Windows.Forms.Button
	Public WithEvents ctlSAbrJahr As System.Windows.Forms.TextBox
	Public WithEvents ctlSAbrMonat As System.Windows.Forms.TextBox
	Public WithEvents ctlSAbrFil As System.Windows.Forms.TextBox
	Public WithEvents ctlDatensätzeSAbr As System.Windows.Forms.TextBox
	Public WithEvents ctlSAbrImpProc As System.Windows.Forms.Button
	Public WithEvents ctlSAbrTest As System.Windows.Forms.Button

	Public WithEvents ctlSAbrImpFile As System.Windows.Forms.TextBox
	Public WithEvents ctlSAbrImpFileSel As System.Windows.Forms.Button
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents __SSTab1_1_TabPage5 As System.Windows.Forms.TabPage
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents ctlOutputFormat As System.Windows.Forms.ComboBox
	Public WithEvents ctlMonat As System.Windows.Forms.ComboBox
	Public WithEvents ctlJahr As System.Windows.Forms.ComboBox
	Public WithEvents __SSTab1_1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents _SSTab1_1 As System.Windows.Forms.TabControl
	Public WithEvents ctlSAbrOK As System.Windows.Forms.CheckBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Info As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Protokoll As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents SSTab1 As Microsoft.VisualBasic.Compatibility.VB6.TabControlArray
    Public WithEvents Speichern As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents _Info_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _Speichern_21 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _Protokoll_2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
#End Region 
End Class
