' Designer-side half of a Windows Forms dialog: it declares grid columns and a label as WithEvents
' fields, plus per-instance connection, credential and device fields; the constructor runs
' InitializeComponent, and Dispose releases the component container before the base form.
Imports System.Diagnostics
Imports System.Net
Imports System.Web
Imports UCClient
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmFeatures
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose, and only if a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally, so the base form is disposed even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents Column0 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label42 As System.Windows.Forms.Label

    Private m_url As String
    Private m_services As New UCClient.dbPacket
    Private m_cred As Net.NetworkCredential
    Private m_creds As String = ""
    Private m_Availablility As Boolean = True
    ''' <summary>
    ''' Friend, so other code in the assembly can set the device; it starts as Nothing.
    ''' </summary>
    Friend m_Device As Device = Nothing
    Private m_DelLoc As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
