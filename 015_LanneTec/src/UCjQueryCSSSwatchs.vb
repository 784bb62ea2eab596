' A user control that fills a combo box with swatch items from CManagejQuery, selects the item
' whose value matches a given string, and raises SelectionChanged with the chosen item's value.
' Init builds the list only on its first call; later calls only reselect. Selection changes raise
' the event only after the first Init has finished.
Imports System.ComponentModel
Imports LMWebCreatorCommon


Public Class UCjQueryCSSSwatchs

    Public m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Guards two things: the one-time fill in Init, and raising SelectionChanged from
    ''' ComboTheme_SelectedIndexChanged.
    ''' </summary>
    Private m_blnInitDone As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Event SelectionChanged(ByVal value As String)
    Public Sub Init(kernel As LMHypKernelWrp11.CLMKernel, itemsel As String)
        Dim colItems As Collection
        If m_blnInitDone = False Then
            m_kernel = kernel
            Dim MngCSSSwatchs = New CManagejQuery(kernel)
            colItems = MngCSSSwatchs.GetSwatchs
            ComboTheme.Items.Clear()
            For Each item As CManagejQuery.cItem In colItems
                ComboTheme.Items.Add(item)
            Next
            ' The flag is set before the selection below, so the first selection made by Init
            ' already raises SelectionChanged.
            m_blnInitDone = True
        End If
        For Each item As CManagejQuery.cItem In ComboTheme.Items
            If item.value = itemsel Then
                ComboTheme.SelectedItem = item
                Exit Sub
            End If
        Next
        ' When no item value equals itemsel, the first item is selected instead.
        ComboTheme.SelectedIndex = 0
    End Sub

    Public Property Label As String
        Get
            Return Me.Label1.Text
        End Get
        Set(value As String)
            Me.Label1.Text = value
        End Set
    End Property


    Private Sub ComboTheme_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboTheme.SelectedIndexChanged
        Dim item As CManagejQuery.cItem
        If m_blnInitDone = True Then
            item = ComboTheme.SelectedItem
            RaiseEvent SelectionChanged(item.value)
        End If
    End Sub
End Class
