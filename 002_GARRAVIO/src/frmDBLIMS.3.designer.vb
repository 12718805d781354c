Partial Class frmDBLIMS
	Inherits System.Windows.Forms.Form
#Region "Vom Windows Form Designer generierter Code "

#End Region
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdBeenden As System.Windows.Forms.Button
	Public WithEvents cmdAltPlaces As System.Windows.Forms.Button
	Public WithEvents chkAltPlace As System.Windows.Forms.CheckBox
	Public WithEvents chkDatumIstEinFeld As System.Windows.Forms.CheckBox
	Public WithEvents chkKleineSchätzwerte As System.Windows.Forms.CheckBox
	Public WithEvents lstDezimaltrenner As System.Windows.Forms.ComboBox
	Public WithEvents lblDezimaltrenner As System.Windows.Forms.Label
	Public WithEvents chkSingleData As System.Windows.Forms.CheckBox
	Public WithEvents chkIncludeHeader As System.Windows.Forms.CheckBox
	Public WithEvents lstStartzeichen As System.Windows.Forms.ComboBox
	Public WithEvents chkLeereFelder As System.Windows.Forms.CheckBox
	Public WithEvents rbtNachEnde As System.Windows.Forms.RadioButton
	Public WithEvents rbtVorEnde As System.Windows.Forms.RadioButton
	Public WithEvents lstZeilenende As System.Windows.Forms.ComboBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents lstEndezeichen As System.Windows.Forms.ComboBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents lstTrennzeichen As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents GridLIMS1 As System.Windows.Forms.DataGridView
	Public WithEvents cmdSelectAll As System.Windows.Forms.Button
	Public WithEvents cmdDeselectAll As System.Windows.Forms.Button
	Public WithEvents cmdSort As System.Windows.Forms.Button
	Public WithEvents lstEncoding As System.Windows.Forms.ComboBox
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents txtMaximumWaitTime As System.Windows.Forms.TextBox
	Public WithEvents lblTimerInterval As System.Windows.Forms.Label
	Public WithEvents txtTimerInterval As System.Windows.Forms.TextBox
	Public WithEvents chkZähler As System.Windows.Forms.CheckBox
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents txtDateiname As System.Windows.Forms.TextBox
	Public WithEvents txtDateipfad As System.Windows.Forms.TextBox
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents cmdPath As System.Windows.Forms.Button
	Public WithEvents cmdAltNames As System.Windows.Forms.Button
	Public WithEvents chkAltNames As System.Windows.Forms.CheckBox
	Public WithEvents chkRTS As System.Windows.Forms.CheckBox
	Public WithEvents chkDTR As System.Windows.Forms.CheckBox
	Public WithEvents lstHandshake As System.Windows.Forms.ComboBox
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents lstParitaet As System.Windows.Forms.ComboBox
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents lstStopbits As System.Windows.Forms.ComboBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents lstDatenbits As System.Windows.Forms.ComboBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents lstBaudrate As System.Windows.Forms.ComboBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents lstCOMPort As System.Windows.Forms.ComboBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents txtTCP_Port As System.Windows.Forms.TextBox
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents txtServer As System.Windows.Forms.TextBox
	Public WithEvents chkUseFile As System.Windows.Forms.CheckBox
End Class
