Imports System.Net.Mail
Imports aldafenCommon
Imports System.Security.Cryptography

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmSetting
	Inherits System.Windows.Forms.Form

	'フォームのサイズを保持する

	''' <summary>
	''' This container is declared without WithEvents, so no Handles clause can bind to it.
	''' </summary>
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Hour boxes for network receive, network send, memory and CPU; WithEvents lets event handlers
	''' attach to each box through Handles clauses.
	''' </summary>
	Friend WithEvents txtNWReceivedHour As System.Windows.Forms.TextBox
	Friend WithEvents txtNWSendHour As System.Windows.Forms.TextBox
	Friend WithEvents txtMemoryHour As System.Windows.Forms.TextBox
	Friend WithEvents txtCPUHour As System.Windows.Forms.TextBox
	''' <summary>
	''' Minute boxes; by name, each matches an hour box above, except disk I/O and drive C, which
	''' have only a minute box among these fields.
	''' </summary>
	Friend WithEvents txtDiskIOMinute As System.Windows.Forms.TextBox
	Friend WithEvents txtDriveCMinute As System.Windows.Forms.TextBox
	Friend WithEvents txtNWReceivedMinute As System.Windows.Forms.TextBox
	Friend WithEvents txtNWSendMinute As System.Windows.Forms.TextBox
	Friend WithEvents txtMemoryMinute As System.Windows.Forms.TextBox
	Friend WithEvents txtCPUMinute As System.Windows.Forms.TextBox
	Friend WithEvents Label35 As System.Windows.Forms.Label
	''' <summary>
	''' Free-form subject text box, declared WithEvents like the other boxes so Handles-bound
	''' handlers can react to it.
	''' </summary>
	Friend WithEvents txtSubjectString As System.Windows.Forms.TextBox
	Friend WithEvents Label36 As System.Windows.Forms.Label

End Class
