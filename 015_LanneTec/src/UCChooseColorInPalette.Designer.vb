<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCChooseColorInPalette
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ListBoxPalette As System.Windows.Forms.ListBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCChooseColorInPalette))
        Me.ListBoxPalette = New System.Windows.Forms.ListBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBoxPalette
        '
        resources.ApplyResources(Me.ListBoxPalette, "ListBoxPalette")
        Me.ListBoxPalette.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ListBoxPalette.Name = "ListBoxPalette"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.ListBoxPalette)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        '
        'UCChooseColorInPalette
        '
        Me.Controls.Add(Me.Panel6)
        resources.ApplyResources(Me, "$this")
        Me.Name = "UCChooseColorInPalette"
        Me.Panel6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
