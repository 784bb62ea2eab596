<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectPageMC
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectPageMC))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.UCCreatePageMC = New LanneTec.UCCreatePageMC()
        Me.ButCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FolderBrowserDialog1
        '
        resources.ApplyResources(Me.FolderBrowserDialog1, "FolderBrowserDialog1")
        '
        'UCCreatePageMC
        '
        Me.UCCreatePageMC.AccessibleDescription = Nothing
        Me.UCCreatePageMC.AccessibleName = Nothing
        resources.ApplyResources(Me.UCCreatePageMC, "UCCreatePageMC")
        Me.UCCreatePageMC.BackgroundImage = Nothing
        Me.UCCreatePageMC.Font = Nothing
        Me.UCCreatePageMC.Name = "UCCreatePageMC"
        '
        'ButCancel
        '
        Me.ButCancel.AccessibleDescription = Nothing
        Me.ButCancel.AccessibleName = Nothing
        resources.ApplyResources(Me.ButCancel, "ButCancel")
        Me.ButCancel.BackgroundImage = Nothing
        Me.ButCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButCancel.Font = Nothing
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.UseVisualStyleBackColor = True
        '
        'FormSelectPageMC
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.UCCreatePageMC)
        Me.Font = Nothing
        Me.MinimizeBox = False
        Me.Name = "FormSelectPageMC"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents UCCreatePageMC As LanneTec.UCCreatePageMC
    Friend WithEvents ButCancel As System.Windows.Forms.Button
End Class
