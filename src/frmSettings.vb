' Holds the control fields, one colour value, and the construction and disposal of a settings
' form, as one part of a partial class derived from Form. The import brings the members of
' DatabaseDefine.modCommon into scope without qualification.
Imports DatabaseDefine.modCommon

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared Friend WithEvents, so other code in the same assembly can reach it
    ''' and event handlers can attach to it with Handles clauses.
    ''' </summary>
    Friend WithEvents chkNameComment4DDL As CheckBox
    Friend WithEvents cmbColor As ComboBox
    Friend WithEvents lblColor As Label
    Friend WithEvents tabConnect As TabPage
    ''' <summary>
    ''' The SSH tunnel controls from here on sit together, with the two radio buttons choosing
    ''' between password and key file authentication.
    ''' </summary>
    Friend WithEvents grpSshTunnel As GroupBox
    Friend WithEvents rdoAuthKeyFile As RadioButton
    Friend WithEvents rdoPassword As RadioButton
    Friend WithEvents chkSshTunnel As CheckBox
    Friend WithEvents btnAuthKeyFileSel As Button
    Friend WithEvents lblAuthKeyFile As Label
    Friend WithEvents txtAuthKeyFilePath As TextBox
    Friend WithEvents txtSshPassword As TextBox
    Friend WithEvents lblSshPass As Label
    Friend WithEvents txtSshUser As TextBox
    Friend WithEvents lblSshUser As Label
    Friend WithEvents txtSshHost As TextBox
    Friend WithEvents lblSshHost As Label
    Friend WithEvents txtTitle As TextBox
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblExcelDB As Label
    Friend WithEvents cmbExcelDB As ComboBox
    Friend WithEvents btnExcelSel As Button
    Friend WithEvents txtExcelPath As TextBox
    Friend WithEvents lblExcelPath As Label
    Friend WithEvents lblInExcelType As Label
    Friend WithEvents cmbInExcelClass As ComboBox
    Friend WithEvents chkExcelDefineSheetBetweenCheck As CheckBox
    Friend WithEvents chkExcelDefineCheck As CheckBox
    Friend WithEvents chkBackup As CheckBox
    Friend WithEvents chkAddTable As CheckBox
    Friend WithEvents lblAddExcelType As Label
    Friend WithEvents cmbAddExcelClass As ComboBox
    Friend WithEvents btnAddExcelSel As Button
    Friend WithEvents lblAddExcelPath As Label
    Friend WithEvents txtAddExcelPath As TextBox
    Friend WithEvents btnTestConn As Button
    Friend WithEvents chkSynonym As CheckBox
    Friend WithEvents txtLogoPath As TextBox
    Friend WithEvents chkLogo As CheckBox
    Friend WithEvents btnLogoFileSel As Button
    Friend WithEvents cmbLogoMode As ComboBox
    Friend WithEvents cmbLogoModeLvl As ComboBox
    Friend WithEvents pbxLogo As PictureBox
    Friend WithEvents grpObject As GroupBox
    Friend WithEvents chkDispSequence As CheckBox
    Friend WithEvents chkDispView As CheckBox
    Friend WithEvents chkDispTrigger As CheckBox
    Friend WithEvents chkDispFunction As CheckBox
    Friend WithEvents btnSQLiteSel As Button
    Friend WithEvents lblSQLitePath As Label
    Friend WithEvents txtSQLitePath As TextBox
    Friend WithEvents chkAddColSheet As CheckBox

    ''' <summary>
    ''' This is a public instance field rather than a constant, so each form instance holds its own
    ''' colour, which callers can replace at run time.
    ''' </summary>
    Public C_ERR_BKCOLOR As Color = Color.MistyRose

    ''' <summary>
    ''' The constructor's only work is the call to InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base class disposal run even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only when disposing is True, and it is skipped when it is
            ' Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
