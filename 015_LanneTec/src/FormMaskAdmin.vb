' Runs a dialog that edits a list of masks, each pairing a mask colour with a source: either an
' image file path or a grey value. A caller calls Init with the kernel, fills the list through
' ClearMasks and PushMask, shows the form, then reads it back with GetMaskCount and GetMask.
' Sources are stored as "Value:" plus a number, but the list shows the localized grey-scale label
' instead, so every path in or out converts between the two forms. Swatch colours come from the
' kernel's mask colour table, or from the hex digits of an "ARGB:" tag.
Option Explicit On
Imports System.Windows.Forms
Imports System.IO
Public Class FormMaskAdmin

  Private OpenFile As New ClassOpenFile
  Private m_kernel As LMHypKernelWrp11.CLMKernel
  Private ResMan As New System.Resources.ResourceManager("LanneTec.strings", System.Reflection.Assembly.GetAssembly(Me.GetType))

  ''' <summary>
  ''' Must run before Add, Modify or PushMask, since each of them reads m_kernel; the file picker
  ''' gets the same kernel.
  ''' </summary>
  Public Sub Init(ByVal kern As LMHypKernelWrp11.CLMKernel)
    OpenFile.m_kernel = kern
    m_kernel = kern
  End Sub

  ''' <summary>
  ''' Yields 0 when the text is not an integer, so 0 alone cannot tell a real zero from bad input.
  ''' </summary>
  ReadOnly Property GreyValue() As Integer
    Get
      Dim P As Integer
      P = 0
      Try
        P = CInt(txtGreyValue.Text)
      Catch
      End Try

      GreyValue = P

    End Get
  End Property

  ''' <summary>
  ''' Lets butOK_Click reject text such as "abc", which GreyValue turns into 0 and so would pass the
  ''' 0–255 range check.
  ''' </summary>
  Private Function GreyValueParses() As Boolean
    Try
      Dim v As Integer = CInt(txtGreyValue.Text)
      Return True
    Catch
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Grey mode encodes as "Value:" plus the number, e.g. "Value:128"; the setter's Mid(Value, 7)
  ''' takes the text after that six-character prefix. Setting "" selects image mode with an empty
  ''' path.
  ''' </summary>
  Property Source() As String
    Get
      If radImage.Checked Then
        Source = txtSource.Text

      Else
        Source = "Value:" & GreyValue
      End If

    End Get
    Set(ByVal Value As String)
      If Value.StartsWith("Value:") Then
        radGreyValue.Checked = True
        txtGreyValue.Text = Mid(Value, 7)

      Else
        radImage.Checked = True
        txtSource.Text = Value

      End If

    End Set
  End Property

  Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
    Dim n As Long

    If radImage.Checked And txtSource.Text = "" Then
      MsgBox(ResMan.GetString("RES_MUST_SELECT_SOURCE_FILE"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
      Return

    ElseIf radGreyValue.Checked AndAlso (GreyValue < 0 Or GreyValue > 255 Or txtGreyValue.Text = "" Or Not GreyValueParses()) Then
      MsgBox(ResMan.GetString("RES_BAD_GREY_VALUE"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
      Return

    End If

    ' Counts rows with a non-empty source column (sub item 2); at least one is required.
    n = 0
    For Each oItem As ListViewItem In ListViewMasks.Items
      If oItem.SubItems(2).Text <> "" Then
        n = n + 1

      End If
    Next

    If n < 1 Then
      MsgBox(ResMan.GetString("RES_MUST_SELECT_MASK_FILE_COLOR"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
      Return
    End If

    ' Hiding rather than closing keeps the list alive so the caller can still read it through
    ' GetMask.
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Hide()

  End Sub

  Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Hide()
  End Sub

  Private Sub butDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDel.Click
    ' Acts on the focused row, which need not be the selected one.
    If Not (ListViewMasks.FocusedItem Is Nothing) Then
      ListViewMasks.FocusedItem.Remove()
    End If

  End Sub

  Private Sub butOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOpen.Click
    Dim sFile As String
    Try
      ' The path is taken only if the file exists; an exception from the picker leaves the text
      ' unchanged.
      sFile = OpenFile.GetImageFile(Me, txtSource.Text, True)
      If File.Exists(sFile) Then
        txtSource.Text = sFile
      End If
    Catch
    End Try

  End Sub

  Private Sub butAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd.Click
    Dim clmask As FormLinkMask
    Dim it As ListViewItem

    ' A fresh link dialog is used for each add and is disposed afterwards. On OK the row text is
    ' the colour's display name, the Tag holds the colour key, sub item 1 is a blank swatch and
    ' sub item 2 is the displayed source.
    clmask = New FormLinkMask
    clmask.Init(m_kernel)
    clmask.ShowDialog(Me)
    If clmask.DialogResult = Windows.Forms.DialogResult.OK Then
      it = ListViewMasks.Items.Add(clmask.UcLibColorCombo1.TexteCouleur)
      it.Tag = clmask.UcLibColorCombo1.Couleur
      ' Without this, sub items take the row's style and the swatch BackColor would not show.
      it.UseItemStyleForSubItems = False
      it.SubItems.Add("")
      If clmask.Source.StartsWith("Value:") Then
        it.SubItems.Add(ResMan.GetString("RES_GREY_SCALE_VALUE") & Mid(clmask.Source, 7))
      Else
        it.SubItems.Add(clmask.Source)
      End If
      it.SubItems(1).BackColor = Drawing.Color.FromArgb(clmask.UcLibColorCombo1.R, clmask.UcLibColorCombo1.G, clmask.UcLibColorCombo1.B)
      RefreshColorsFromKernel()
    End If
    clmask.Dispose()
  End Sub

  ''' <summary>
  ''' Double-clicking edits the focused row, the same as pressing Modify.
  ''' </summary>
  Private Sub ListViewMasks_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewMasks.DoubleClick
    Call butModify_Click(Nothing, Nothing)
  End Sub

  Private Sub butModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butModify.Click
    Dim clmask As FormLinkMask

    If Not (ListViewMasks.FocusedItem Is Nothing) Then
      clmask = New FormLinkMask
      clmask.Init(m_kernel)
      clmask.UcLibColorCombo1.Couleur = CStr(ListViewMasks.FocusedItem.Tag)
      ' Turns the displayed label form back into "Value:n". Mid starts just past the label, so if
      ' the label is six characters long, Mid from 7 returns the number.
      If ListViewMasks.FocusedItem.SubItems(2).Text.StartsWith(ResMan.GetString("RES_GREY_SCALE_VALUE")) Then
        clmask.Source = "Value:" & Mid$(ListViewMasks.FocusedItem.SubItems(2).Text, ResMan.GetString("RES_GREY_SCALE_VALUE").Length + 1)
      Else
        clmask.Source = ListViewMasks.FocusedItem.SubItems(2).Text
      End If

      clmask.ShowDialog(Me)
      If clmask.DialogResult = Windows.Forms.DialogResult.OK Then
        ListViewMasks.FocusedItem.Text = clmask.UcLibColorCombo1.TexteCouleur
        ListViewMasks.FocusedItem.Tag = clmask.UcLibColorCombo1.Couleur
        If clmask.Source.StartsWith("Value:") Then
          ListViewMasks.FocusedItem.SubItems(2).Text = ResMan.GetString("RES_GREY_SCALE_VALUE") & Mid(clmask.Source, 7)
        Else
          ListViewMasks.FocusedItem.SubItems(2).Text = clmask.Source
        End If
        ListViewMasks.FocusedItem.SubItems(1).BackColor = Drawing.Color.FromArgb(clmask.UcLibColorCombo1.R, clmask.UcLibColorCombo1.G, clmask.UcLibColorCombo1.B)
        RefreshColorsFromKernel()
      End If
      clmask.Dispose()

    End If

  End Sub

  ''' <summary>
  ''' For each row whose Tag is not an "ARGB:" tag, cuts the tag at its first ";" and then at its
  ''' first ":" (e.g. "Red:x;y" gives "Red") and paints the swatch from the matching kernel entry.
  ''' If several entries match, the last one wins.
  ''' </summary>
  Private Sub RefreshColorsFromKernel()
    Dim v As ListViewItem
    Dim strutil As String
    Dim i As Integer
    Dim r As Byte, g As Byte, b As Byte, a As Byte
    Dim f As Boolean
    Dim t As String
    Dim tr As Integer

    For Each v In ListViewMasks.Items
      strutil = CStr(v.Tag)
      If Not strutil.StartsWith("ARGB:") Then
        f = False
        tr = strutil.IndexOf(";")
        If tr > -1 Then
          strutil = Mid$(strutil, 1, tr)
        End If
        tr = strutil.IndexOf(":")
        If tr > -1 Then
          strutil = Mid$(strutil, 1, tr)
        End If
        For i = 0 To (m_kernel.GetNMaskColor() - 1)
          m_kernel.GetMaskColorAt(i, r, g, b, a, t)
          If t = strutil Then
            v.SubItems(1).BackColor = Drawing.Color.FromArgb(CType(r, Integer), CType(g, Integer), CType(b, Integer))
            f = True
          End If
        Next
        ' A name the kernel no longer knows is replaced by kernel entry 0, changing the row's
        ' text, Tag and swatch.
        If Not f Then
          m_kernel.GetMaskColorAt(0, r, g, b, a, t)
          v.Text = VBHelpers.ConvertColorName(t)
          v.Tag = t
          v.SubItems(1).BackColor = Drawing.Color.FromArgb(CType(r, Integer), CType(g, Integer), CType(b, Integer))
        End If
      End If
    Next

  End Sub

  ''' <summary>
  ''' Each radio button enables only the panel of its own mode.
  ''' </summary>
  Private Sub radImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radImage.CheckedChanged
    panImage.Enabled = radImage.Checked
  End Sub

  Private Sub radGreyValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radGreyValue.CheckedChanged
    panGreyValue.Enabled = radGreyValue.Checked
  End Sub

  ''' <summary>
  ''' Adds a row from a stored colour string and an encoded source. The swatch starts with the text
  ''' "(deleted)", which is cleared only when the colour resolves, so an unknown name stays marked.
  ''' </summary>
  Public Sub PushMask(ByVal colorname As String, ByVal source As String)
    Dim it As ListViewItem
    Dim r As Integer, g As Integer, b As Integer, a As Integer
    Dim i As Integer
    Dim p As Integer
    Dim strutil As String

    it = Me.ListViewMasks.Items.Add(VBHelpers.ConvertColorName(colorname))
    it.Tag = colorname
    it.UseItemStyleForSubItems = False
    it.SubItems.Add("(deleted)")
    If source.StartsWith("Value:") Then
      it.SubItems.Add(ResMan.GetString("RES_GREY_SCALE_VALUE") & Mid(source, 7))

    Else
      it.SubItems.Add(source)

    End If
    ' Only the part before ";" is kept; unlike RefreshColorsFromKernel, a ":" is not cut here.
    p = InStr(colorname, ";")
    If p > 0 Then
      colorname = Mid(colorname, 1, p - 1)
    End If
    If colorname.StartsWith("ARGB:") Then
      ' Reads hex pairs: "ARGB:FF102030" gives a=255, r=16, g=32, b=48. Alpha is parsed but the
      ' swatch ignores it.
      a = CInt("&H" & Mid(colorname, 6, 2))
      r = CInt("&H" & Mid(colorname, 8, 2))
      g = CInt("&H" & Mid(colorname, 10, 2))
      b = CInt("&H" & Mid(colorname, 12, 2))
      it.SubItems(1).BackColor = System.Drawing.Color.FromArgb(r, g, b)
      it.SubItems(1).Text = ""

    Else
      For i = 0 To (m_kernel.GetNMaskColor() - 1)
        m_kernel.GetMaskColorAt(i, r, g, b, a, strutil)
        If strutil = colorname Then
          it.SubItems(1).BackColor = System.Drawing.Color.FromArgb(r, g, b)
          it.SubItems(1).Text = ""
        End If
      Next
    End If

  End Sub

  ''' <summary>
  ''' idx runs from 0 to GetMaskCount()-1. The Tag is returned as stored, suffix included, and the
  ''' source is converted back to the encoding PushMask accepts.
  ''' </summary>
  Public Sub GetMask(ByVal idx As Integer, ByRef colorname As String, ByRef source As String)
    Dim it As ListViewItem

    it = Me.ListViewMasks.Items.Item(idx)
    colorname = CStr(it.Tag)
    If it.SubItems(2).Text.StartsWith(ResMan.GetString("RES_GREY_SCALE_VALUE")) Then
      source = "Value:" & Mid(it.SubItems(2).Text, ResMan.GetString("RES_GREY_SCALE_VALUE").Length + 1)
    Else
      source = it.SubItems(2).Text
    End If
  End Sub
  Public Function GetMaskCount()
    GetMaskCount = ListViewMasks.Items.Count
  End Function

  ''' <summary>
  ''' Also resets the form's own source to image mode with an empty path.
  ''' </summary>
  Public Function ClearMasks()
    ListViewMasks.Items.Clear()
    Source = ""
  End Function

  ''' <summary>
  ''' Enter goes through butOK_Click, so its validation still applies; Escape cancels; other keys
  ''' get the default handling.
  ''' </summary>
  Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
    Dim bHandled As Boolean

    If keyData = Keys.Escape Then
      Me.butCancel_Click(Nothing, Nothing)
      bHandled = True

    ElseIf keyData = Keys.Enter Then
      Me.butOK_Click(Nothing, Nothing)
      bHandled = True

    Else
      bHandled = MyBase.ProcessDialogKey(keyData)

    End If
    Return bHandled

  End Function

End Class
