Partial Class frmScan
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents cmdAnalyse As System.Windows.Forms.Button
    Public WithEvents cmdVergleich As System.Windows.Forms.Button
	Public WithEvents cmdAusZoomen As System.Windows.Forms.Button
	Public WithEvents cmdNullLinie As System.Windows.Forms.Button
	Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents chkDrawValleyMarks As System.Windows.Forms.CheckBox
    Public WithEvents chkDrawPeakMarks As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Public WithEvents chkGlaetten As System.Windows.Forms.CheckBox
    Public WithEvents chkNullLine As System.Windows.Forms.CheckBox
    Public WithEvents chkUseFactor As System.Windows.Forms.CheckBox
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents TracDeltaE As System.Windows.Forms.TrackBar
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents TrackMinPeakHeight As System.Windows.Forms.TrackBar
    Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents rbtUseBigSymbols As System.Windows.Forms.RadioButton
	Public WithEvents rbtUseSmallSymbols As System.Windows.Forms.RadioButton
	Public WithEvents GroupBox4 As System.Windows.Forms.GroupBox
	Public WithEvents lblAktuellerScan As System.Windows.Forms.Label
	Public WithEvents lstScan As System.Windows.Forms.ComboBox
	Public WithEvents rbtOverWrite As System.Windows.Forms.RadioButton
	Public WithEvents rbtOverLay As System.Windows.Forms.RadioButton
	Public WithEvents lblStatus As System.Windows.Forms.Label
	Public WithEvents TrackEdge As System.Windows.Forms.TrackBar
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents TrackSmoothFactor As System.Windows.Forms.TrackBar
	Public WithEvents lblGFaktor As System.Windows.Forms.Label
	Public WithEvents TrackMultiplicator As System.Windows.Forms.TrackBar
	Public WithEvents lblMultiplikator As System.Windows.Forms.Label
	Public WithEvents cmdZero2 As System.Windows.Forms.Button
	Public WithEvents cmdZero3 As System.Windows.Forms.Button
	Public WithEvents cmdZero1 As System.Windows.Forms.Button
	Public WithEvents TrackXShift As System.Windows.Forms.TrackBar
	Public WithEvents cmdYGrid As System.Windows.Forms.Button
	Public WithEvents cmdXGrid As System.Windows.Forms.Button
	Public WithEvents cmdBericht As System.Windows.Forms.Button
	Public WithEvents cmdDrucken As System.Windows.Forms.Button
	Public WithEvents chkMouseTracking As System.Windows.Forms.CheckBox
	Public WithEvents chkDrawGauss As System.Windows.Forms.CheckBox
	Public WithEvents cmdZero4 As System.Windows.Forms.Button
	Public WithEvents lblYShift As System.Windows.Forms.Label
	Public WithEvents TrackYShift As System.Windows.Forms.TrackBar
	Public WithEvents lblXShift As System.Windows.Forms.Label
#End Region
End Class
