<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainMenuFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents mnu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuMsgStr As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuMsg As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents btnNotificationButton As System.Windows.Forms.Button
    Public WithEvents _tbrToolbar_Button1 As System.Windows.Forms.ToolStripButton
    Public WithEvents tbrToolbar As System.Windows.Forms.ToolStrip
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MainContextMenuStrip As ContextMenuStrip
    Friend WithEvents OpenModulesFlowLayoutPanel As FlowLayoutPanel
    Friend WithEvents ApplicationsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AccountsPayableToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChecksToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MenuOptionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LocationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TopToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BottomToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnScrollLeft As Button
    Friend WithEvents btnScrollRight As Button
    Friend WithEvents OpenModulesFlpContainer As Panel
    Friend WithEvents NotificationCTXMnu As ContextMenuStrip
    Friend WithEvents mnuPendRev As ToolStripMenuItem
    Friend WithEvents mnuPendAppr As ToolStripMenuItem
    Friend WithEvents mnuReqRej As ToolStripMenuItem
    Friend WithEvents mnuReqAppr As ToolStripMenuItem
    Friend WithEvents mnuArchiveNotify As ToolStripMenuItem
    Friend WithEvents tsTextBox2 As ToolStripTextBox
    Friend WithEvents ctxLoginCYBELIO As ToolStripMenuItem
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController

    Private Const SW_SHOW As Short = 5
    Private Const PROXY_PROCESS_NAME As String = "MainMenuProxy"
    Private WithEvents menuProxy As New MainMenuProxy.MenuProxy
    Private businessLogic As IBusinessLogic
    Private logger As Serilog.ILogger
    Private IsFormLoaded As Boolean
    Private m_FormOrigHeight As Integer
End Class
