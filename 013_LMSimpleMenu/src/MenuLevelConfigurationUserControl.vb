''' <summary>
''' Holds one level of a menu as an editable list. It adds, removes and reorders Model.MenuElement
''' objects in the Elements list it shares with its creator, and mirrors their names as rows in
''' LevelList. Selection changes in LevelList drive the enabled state of the buttons and raise
''' ElementSeleted. Add and remove raise ElementAdded and ElementRemoved, and every event passes
''' UserControlIndex so a listener can tell which level sent it. While m_btnInit is True, selection
''' changes made in code raise no ElementSeleted.
''' </summary>
Public Class MenuLevelConfigurationUserControl
    Public Delegate Sub ElementSeletedEventHandler(ByVal senderIndex As Integer, ByRef element As Model.MenuElement)
    Public Event ElementSeleted As ElementSeletedEventHandler
    Public Delegate Sub ElementRemovedEventHandler(ByVal senderIndex As Integer, ByRef element As Model.MenuElement)
    Public Event ElementRemoved As ElementRemovedEventHandler
    Public Delegate Sub ElementAddedEventHandler(ByVal senderIndex As Integer, ByRef element As Model.MenuElement)
    Public Event ElementAdded As ElementAddedEventHandler
    Public ReadOnly Elements As List(Of Model.MenuElement) = New List(Of Model.MenuElement)
    Public ObjectName As String
    Public ReadOnly UserControlIndex As Integer
    Private m_btnInit As Boolean = False
    Public Kernel As LMHypKernelWrp11.CLMKernel

    Public Sub New(ByVal controlIndex As Integer, ByRef _elements As List(Of Model.MenuElement))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The list is a reference type, so this control adds to, removes from and reorders the
        ' caller's own list rather than a copy.
        Elements = _elements
        UserControlIndex = controlIndex
        ' The level number is appended to the group caption, so index 2 gives "<caption>-2".
        Me.ElementsCroupBox.Text = Me.ElementsCroupBox.Text + "-" + controlIndex.ToString

    End Sub

    Private Sub FormConfigureMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Raising the flag around Init keeps the selection changes made while rows are first
        ' filled from raising ElementSeleted.
        m_btnInit = True
        Init()
        m_btnInit = False
    End Sub

    ''' <summary>
    ''' Call this after an element's Name has been changed outside the control, so that the selected
    ''' row shows the new text; the flag stops the row replacement from being reported as a new
    ''' selection.
    ''' </summary>
    Public Sub CurrentElementChanged()
        m_btnInit = True
        Dim selectedIndex As Integer = Me.LevelList.SelectedIndex
        If selectedIndex >= 0 And selectedIndex < Elements.Count Then
            Me.LevelList.Items(selectedIndex) = Elements(selectedIndex).Name
        End If
        m_btnInit = False
    End Sub

    Private Sub Init()
        'init ui control
        FillMenuLevel()
        EnsureButtonsEnabledDisabled()

    End Sub

    Public Sub SetFirstItemAsSelected()
        If Me.LevelList.Items.Count > 0 Then
            Me.LevelList.SelectedIndex = 0
        End If
        EnsureButtonsEnabledDisabled()
    End Sub

    Private Sub FillMenuLevel()
        Dim selectedIndex As Integer = Me.LevelList.SelectedIndex
        ' The index is captured before Clear and put back afterwards, provided the rebuilt list is
        ' still long enough to hold it. Clearing and refilling from Elements is what makes a
        ' reorder in the list visible.
        Me.LevelList.Items.Clear()
        For Each item In Elements
            ' Elements whose Name is Nothing get no row, so row positions match Elements indices
            ' only while every element has a name.
            If item.Name IsNot Nothing Then
                Me.LevelList.Items.Add(item.Name)
            End If
        Next
        If selectedIndex >= 0 And selectedIndex < LevelList.Items.Count Then
            Me.LevelList.SelectedIndex = selectedIndex
        End If
        EnsureButtonsEnabledDisabled()
    End Sub

    Private Function GenerateElementId(ByVal index As Integer) As String
        Dim genId As String = ""
        Using cryptoProvider As New System.Security.Cryptography.RNGCryptoServiceProvider()
            Dim randomBytes(5) As Byte
            cryptoProvider.GetBytes(randomBytes)
            ' BitConverter.ToString joins the six random bytes as hex pairs separated by hyphens,
            ' which become underscores here. Index 2 gives "@ObjectName@_MenuItem3_" followed by
            ' six underscore-separated pairs. The @ObjectName@ token is kept literally.
            genId = "@ObjectName@_MenuItem" + (index + 1).ToString + "_" + BitConverter.ToString(randomBytes).Replace("-", "_")
        End Using
        Return genId
    End Function

    Private Sub AddElementLevel()
        Dim elementCount As Integer = Me.LevelList.Items.Count
        Dim newElement As Model.MenuElement = New Model.MenuElement("Element " + (elementCount + 1).ToString())
        ' The row count gives both the numbering and the id: with 2 rows the new element is
        ' "Element 3" with an id containing "MenuItem3".
        newElement.ID = GenerateElementId(elementCount)
        newElement.Branch = New LMHypKernelWrp11.CLMBranch
        ' Kernel must be assigned before any element is added, since each new branch is bound to
        ' it here.
        newElement.Branch.SetKernel(Kernel)
        newElement.Branch.SetForceRoot(True)
        Elements.Add(newElement)
        Me.LevelList.Items.Add(newElement.Name)
        EnsureButtonsEnabledDisabled()
        ' Selecting the first row here raises ElementSeleted before ElementAdded; the added event
        ' carries the new element.
        If Me.LevelList.SelectedIndex = (-1) Then
            Me.LevelList.SelectedIndex = 0
        End If
        RaiseEvent ElementAdded(UserControlIndex, newElement)
    End Sub

    Private Sub RemoveElementLevel()
        Dim selectedIndex As Integer = Me.LevelList.SelectedIndex
        If Me.LevelList.SelectedIndex = (-1) Then Exit Sub
        Elements.RemoveAt(Me.LevelList.SelectedIndex)
        Me.LevelList.Items.RemoveAt(Me.LevelList.SelectedIndex)
        ' The same position is selected again if it still exists, otherwise the new last row.
        ' Removing row 2 of 3 leaves 2 rows, so row 1 is selected.
        If selectedIndex < Me.LevelList.Items.Count Then
            Me.LevelList.SelectedIndex = selectedIndex
        ElseIf Me.LevelList.Items.Count > 0 Then
            Me.LevelList.SelectedIndex = Me.LevelList.Items.Count - 1
        End If
        EnsureButtonsEnabledDisabled()
        ' The event carries the element that is now selected, not the removed one, or Nothing once
        ' the level is empty.
        Dim rElm As Model.MenuElement = Nothing
        If Me.LevelList.SelectedIndex <> (-1) Then
            rElm = Elements(Me.LevelList.SelectedIndex)
        End If
        RaiseEvent ElementRemoved(UserControlIndex, rElm)
    End Sub

    Private Sub LevelAddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelAddBtn.Click
        AddElementLevel()
    End Sub

    Private Sub LevelRemoveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelRemoveBtn.Click
        RemoveElementLevel()
        ' The list is rebuilt from Elements after the removal.
        FillMenuLevel()
    End Sub

    Private Sub EnsureButtonsEnabledDisabled()
        ' Add stays enabled in every state. A single row is both first and last, so both move
        ' buttons are disabled for it.
        Me.LevelAddBtn.Enabled = True
        If Me.LevelList.SelectedIndex = (-1) Then
            Me.LevelRemoveBtn.Enabled = False
            Me.LevelMoveUpBtn.Enabled = False
            Me.LevelMoveDownBtn.Enabled = False
        Else
            Me.LevelRemoveBtn.Enabled = True
            If Me.LevelList.SelectedIndex = 0 Then
                Me.LevelMoveUpBtn.Enabled = False
            Else
                Me.LevelMoveUpBtn.Enabled = True
            End If
            If Me.LevelList.SelectedIndex = Me.LevelList.Items.Count - 1 Then
                Me.LevelMoveDownBtn.Enabled = False
            Else
                Me.LevelMoveDownBtn.Enabled = True
            End If
        End If
    End Sub

    Private Sub MoveUpLevelItem(ByVal index As Integer)
        Dim selectedIndex As Integer = Me.LevelList.SelectedIndex
        If Elements.CanMoveUp(selectedIndex) Then
            Elements.MoveUp(selectedIndex)
            ' The selection is moved before FillMenuLevel, so the rebuild captures the element's
            ' new position and selects it again. The selection change also raises ElementSeleted,
            ' because m_btnInit is False here.
            Me.LevelList.SelectedIndex = Me.LevelList.SelectedIndex - 1
            FillMenuLevel()
        End If
    End Sub

    Private Sub MoveDownLevelItem(ByVal index As Integer)
        Dim selectedIndex As Integer = Me.LevelList.SelectedIndex
        If Elements.CanMoveDown(selectedIndex) Then
            Elements.MoveDown(selectedIndex)
            Me.LevelList.SelectedIndex = Me.LevelList.SelectedIndex + 1
            FillMenuLevel()
        End If
    End Sub

    Private Sub LevelMoveUpBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelMoveUpBtn.Click
        MoveUpLevelItem(Me.LevelList.SelectedIndex)
    End Sub

    Private Sub LevelMoveDownBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelMoveDownBtn.Click
        MoveDownLevelItem(Me.LevelList.SelectedIndex)
    End Sub

    Private Sub LevelList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelList.SelectedIndexChanged
        ' Selection changes made while the flag is raised in code end here, without notifying
        ' listeners.
        If m_btnInit = True Then Exit Sub
        Dim seletedEml As Model.MenuElement = Nothing
        If Me.LevelList.SelectedIndex <> (-1) Then
            seletedEml = Elements(Me.LevelList.SelectedIndex)
        End If
        RaiseEvent ElementSeleted(UserControlIndex, seletedEml)
        EnsureButtonsEnabledDisabled()
    End Sub

End Class
