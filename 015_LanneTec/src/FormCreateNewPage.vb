' Hosts the UCCreatePage control as a modal dialog for making a new page from a dictionary of
' pages supplied by the caller. The control is set up once, on first activation. Finish creates
' the page, writes its palette and sometimes the theme, then closes with OK. Cancel and Escape
' close with Cancel. Closing always runs UCDispose on the control, and after ShowDialog the caller
' reads GetPageFilename and PageExtension.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports LMHypKernelWrp11
Imports LMUtilRes11
Imports Microsoft.VisualBasic
Imports System.ApplicationException
Imports Newtonsoft.Json.Linq
Imports LMWebCreatorCommon
Imports LMWebCreatorCommon.utils
Imports System.Collections.Generic

Public Class FormCreateNewPage

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag limits the control setup to
    ''' the first activation.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    Private m_loadingReg As Boolean = False
    Private PageFilename As String
    Private _pages As Dictionary(Of String, String)

    <CLSCompliant(False)> _
    Public Sub New(ByVal pagePathByDescription As Dictionary(Of String, String))
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Kept until the first activation, where it is handed to SetForSpecificNewPage after Init.
        _pages = pagePathByDescription
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FormSelectPage_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        If Not (m_blnInitDone) Then
            Me.Cursor = Cursors.WaitCursor
            UCCreatePage.Init(False)
            UCCreatePage.SetForSpecificNewPage(_pages)
            Me.Cursor = Cursors.Default
            m_blnInitDone = True
        End If
    End Sub
    Public ReadOnly Property PageExtension() As String
        Get
            Return UCCreatePage.cboExtention.Text
        End Get
    End Property

    Private Sub ButFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UCCreatePage.FinishClick
        ' With no styles listed there is nothing to create, so the dialog ends as Cancel and
        ' PageFilename stays unset.
        If UCCreatePage.ListViewStyleV5.Items.Count = 0 Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Else
            PageFilename = UCCreatePage.CreatePage()
            ' An empty name from CreatePage means no page was made, and the dialog then stays
            ' open.
            If PageFilename <> "" Then
                'LibTheme
                UCCreatePage.SavePalette()
                UCCreatePage.CopyPalettes()
                UCCreatePage.SavePaletteToPage(PageFilename)
                If UCCreatePage.ListViewThemeColorFix.Visible Then
                    Dim objTheme As LanneTec.UCCreatePage.LibTheme = UCCreatePage.GetCurrentTheme()
                    ' The theme is stored only while the theme colour list is shown.
                    LMWebCreatorCommon.Context.AppCtx.Kernel.SetApplicationData("LWCTheme", objTheme.Theme)
                End If
                'End LibTheme
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub FormSelectPage2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Me.UCCreatePage.UCDispose()
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Escape Then
            ' Escape takes the Cancel path, and returning True stops the base class from handling
            ' the key again.
            ButCancel_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Nothing unless Finish created a page.
    ''' </summary>
    Public Function GetPageFilename() As String
        Return PageFilename
    End Function

End Class
