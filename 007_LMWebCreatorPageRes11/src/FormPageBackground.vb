' Edits a page's background: either a plain color, or an image file, optionally with color masks
' applied over a source image. On first activation the page's color, background file, masks and
' mask source are copied into m_BackgroundFile and m_masks. The radio buttons, the library picker,
' the file picker, the mask editor and the two color combos then change only this copy. OK (or
' Enter) pushes an undo record, writes the copy back to m_page and asks the kernel to regenerate;
' Escape closes with Cancel and leaves the page as it was. The m_blnInitDone flag keeps the change
' handlers idle while the controls are being filled.
Imports LanneTec.VBHelpers
Imports LanneTec
Imports LMWebCreatorCommon
Imports LMWebCreatorCommon.Context
Imports LMHypKernelWrp11


<CLSCompliant(False)> _
Public Class FormPageBackground
    ''' <summary>
    ''' Set at the end of the first OnActivated; until then the radio and color-combo handlers
    ''' return without acting, so filling the controls cannot clear or rewrite the copied mask list.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' Page being edited; in this form it is written only in ButOk_Click.
    ''' </summary>
    Public m_page As LMHypPageWRP11.CLMPage = Nothing
    Public lang As String
    Public slang As String
    Public param As String
    Dim OpenFile As New LanneTec.ClassOpenFile
    Dim ResMan As New System.Resources.ResourceManager("LMWebCreatorPageRes11.strings", Me.GetType().Assembly)

#Region "BACKGROUNDIMAGE"
  
    ''' <summary>
    ''' Working copy of the page's background file name; empty when there is no plain image file,
    ''' for example after a library image with masks is chosen.
    ''' </summary>
    Public m_BackgroundFile As String
    Public m_masks As New Masks

#End Region

#Region "backgroundimage"
    ''' <summary>
    ''' Working copy of the page's masks: filename_src is the source image the masks apply to, and b
    ''' holds Mask objects in a VB Collection, so its indices run from 1 to Count.
    ''' </summary>
    Public Class Masks
        Public filename_src As String
        Public b As New Collection
    End Class
    Public Class Mask
        Public Filename As String
        Public ColorName As String
    End Class
#End Region
    Public Sub New(ByVal pg As LMHypPageWRP11.CLMPage)
        MyBase.New()
       
        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        Dim file As IO.FileInfo = New IO.FileInfo(Application.ExecutablePath)
      
        butMask.Visible = True
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        m_page = pg
        LMInitControls(Me.Controls)
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        ' Loading happens on the first activation only; later activations, such as returning from
        ' a child dialog, skip it.
        If Not m_blnInitDone Then
            UcLibBGColor.Init(AppCtx.Kernel)
            OpenFile.m_kernel = AppCtx.Kernel
            UcLibColorCombo1.Init(AppCtx.Kernel)
            UcLibColorCombo2.Init(AppCtx.Kernel)

            UcLibBGColor.Couleur = m_page.BGColor

            m_BackgroundFile = m_page.BackgroundFile
            Dim i As Int32
            Dim nb As Int32

            m_page.GetNMasks(nb)
            Dim mask As Mask
            ' The page's mask indices start at 0, while the Collection's start at 1.
            For i = 0 To nb - 1
                mask = New Mask
                m_page.GetMask(i, mask.Filename, mask.ColorName)
                m_masks.b.Add(mask)
            Next

            m_page.GetMaskSource(m_masks.filename_src)
            UpdateMaskColors()
            Dim blnM As Boolean = False
            ' nb is an integer and the comparison a Boolean (True being -1), so the Or is nonzero,
            ' and blnM set, when the page has any mask or a non-empty file; e.g. nb = 0 with file
            ' "" gives 0 and selects color mode.
            If (nb Or (m_BackgroundFile <> "")) Then
                blnM = True
            End If

            'update les options
            If Not blnM Then
                ' Checking the radio here raises CheckedChanged, but the handlers do nothing yet
                ' because m_blnInitDone is still False.
                RadioColor.Checked = True
                UcLibBGColor.Enabled = True
                PanelGrpBkFile.Enabled = False
            Else
                RadioBkFilename.Checked = True
                UcLibBGColor.Enabled = False
                LmBackgroundFile.Text = m_BackgroundFile

            End If

            If param = "TEMPLATECOLORS" Then

            End If

            m_blnInitDone = True
        End If

    End Sub

  
    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click

        ' The undo record is pushed before any property changes, so it holds the page as it was
        ' when OK was pressed.
        AppCtx.Kernel.PushUndoModifyObject(m_page, False)

        ' Color mode removes the file, the masks and the mask source from the page.
        If RadioColor.Checked Then

            m_page.BGColor = UcLibBGColor.Couleur()

            m_page.BackgroundFile = ""
            m_page.ClearMasks()
            m_page.SetMaskSource("")

            AppCtx.Kernel.RegenerateObjects()

        End If

        If RadioBkFilename.Checked Then

            m_page.BackgroundFile = LmBackgroundFile.Text
            ' The masks below replace the page's own.
            m_page.ClearMasks()
            AppCtx.Kernel.RegenerateObjects()
        End If

        ' Count serves as the condition: any nonzero number of masks is added in Collection order
        ' from index 1, after the ClearMasks calls above.
        If m_masks.b.Count Then
            Dim i As Int32
            Dim n As Int32 = m_masks.b.Count
            Dim mask As Mask
            For i = 1 To n
                mask = m_masks.b.Item(i)
                m_page.AddMask(mask.Filename, mask.ColorName)
            Next
            m_page.SetMaskSource(m_masks.filename_src)
            AppCtx.Kernel.RegenerateObjects()
        End If


        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnSelFromLib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFromLib.Click

        Dim mask As FormSelectImage.Mask
        Dim img As FormSelectImage.LibImage
        Dim util As New Util
        ' The working copy changes only when this returns True.
        If util.GetImageTileFromLibrairie(Me, img) Then
            Dim i As Int32
            Dim n As Int32 = img.Masks.Count

            ' A library image with masks becomes the mask source and replaces the whole mask list,
            ' with no plain file; one without masks becomes the plain background file and the mask
            ' list is kept.
            If (n) Then
                m_BackgroundFile = ""
                m_masks.b.Clear()
                m_masks.filename_src = img.Filename
                For i = 1 To n
                    mask = img.Masks.Item(i)
                    Dim maskX As New Mask
                    maskX.Filename = mask.Filename
                    maskX.ColorName = mask.Color
                    m_masks.b.Add(maskX)
                Next
                LmBackgroundFile.Text = m_BackgroundFile

            Else
                m_BackgroundFile = img.Filename
                LmBackgroundFile.Text = m_BackgroundFile
            End If
        End If
    End Sub

    Private Sub butFNSelUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFNSelUp.Click
        ' The current text is passed in as the starting value, and the returned name becomes both
        ' the text and the working file name.
        LmBackgroundFile.Text = OpenFile.GetImageFile(Me, LmBackgroundFile.Text, True)
        m_BackgroundFile = LmBackgroundFile.Text
    End Sub

    Private Sub RadioColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioColor.CheckedChanged

        If m_blnInitDone Then
            UcLibBGColor.Enabled = RadioColor.Checked
            ' Selecting color mode discards the working file name and masks, so OK writes none of
            ' them back; the text box keeps its text.
            If RadioColor.Checked Then
                m_BackgroundFile = ""
                m_masks.b.Clear()
                m_masks.filename_src = ""

            End If
        End If

    End Sub

    Private Sub RadioBkFilename_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioBkFilename.CheckedChanged

        If m_blnInitDone Then
            PanelGrpBkFile.Enabled = RadioBkFilename.Checked
            If RadioBkFilename.Checked Then
                ' The file name is taken back from the text box, since switching to color mode had
                ' emptied m_BackgroundFile.
                m_BackgroundFile = LmBackgroundFile.Text


            End If
        End If


    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Escape closes with Cancel without touching the page; Enter runs the same code as the OK
        ' button.
        If keyData = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Return True
        End If

        If keyData = Keys.Enter Then
            ButOk_Click(Nothing, Nothing)
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub butMask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMask.Click


        Dim f As New FormMaskAdmin
        Dim i As Int32
        Dim color As String

        f.Init(AppCtx.Kernel)
        ' PushMask takes the color before the file name, and f.GetMask below fills the color first
        ' as well, unlike m_page.GetMask, which takes the file name first.
        f.Source = m_masks.filename_src
        For i = 1 To m_masks.b.Count
            Dim mask As Mask = m_masks.b.Item(i)
            Dim maskfilename As String = mask.Filename
            color = mask.ColorName

            f.PushMask(color, maskfilename)
        Next

        f.ShowDialog(Me)
        ' On Cancel the working masks stay unchanged; on OK the mask source and the whole list are
        ' replaced by the editor's result.
        If f.DialogResult = Windows.Forms.DialogResult.OK Then
            m_masks.filename_src = f.Source
            m_masks.b.Clear()
            For i = 0 To f.GetMaskCount - 1
                Dim maskX As New Mask
                f.GetMask(i, maskX.ColorName, maskX.Filename)
                m_masks.b.Add(maskX)
            Next
            LmBackgroundFile.Text = m_BackgroundFile

            UpdateMaskColors()
        End If

    End Sub

    ''' <summary>
    ''' Shows a color combo for each of the first two masks only: combo 1 gets mask 1's color, combo
    ''' 2 mask 2's; e.g. with one mask combo 2 is hidden and combo 1 shows mask 1's color. Further
    ''' masks get no combo.
    ''' </summary>
    Private Sub UpdateMaskColors()
        Dim n As Int32 = m_masks.b.Count
        If n = 0 Then
            UcLibColorCombo1.Visible = False
        End If

        If n < 2 Then
            UcLibColorCombo2.Visible = False
        End If

        Dim i As Int32
        Dim color As String

        For i = 1 To n
            color = m_masks.b.Item(i).ColorName
            Select Case i - 1
                Case 0
                    UcLibColorCombo1.Couleur = color
                    UcLibColorCombo1.Visible = True
                Case 1
                    UcLibColorCombo2.Couleur = color
                    UcLibColorCombo2.Visible = True

            End Select
        Next


    End Sub

    Private Sub UcLibColorComboR1_SettingChanged() Handles UcLibColorCombo1.SettingChanged
        If m_blnInitDone = False Then Return
        Dim i As Int32
        Dim n As Int32 = m_masks.b.Count
        ' The list is rebuilt from arrays with only the first mask's color replaced by the
        ' combo's, keeping file names and order; with no masks nothing happens.
        If n Then
            Dim files(n - 1) As String
            Dim colors(n - 1) As String

            For i = 1 To n
                Dim m As Mask = m_masks.b.Item(i)
                files(i - 1) = m.Filename
                colors(i - 1) = m.ColorName
            Next
            colors(0) = UcLibColorCombo1.Couleur()

            m_masks.b.Clear()

            For i = 0 To n - 1
                Dim m As Mask = New Mask
                m.Filename = files(i)
                m.ColorName = colors(i)
                m_masks.b.Add(m)
            Next

            UpdateMaskColors()
        End If
    End Sub
    Private Sub UcLibColorComboR2_SettingChanged() Handles UcLibColorCombo2.SettingChanged
        If m_blnInitDone = False Then Return
        Dim i As Int32
        Dim n As Int32 = m_masks.b.Count
        If n Then
            Dim files(n - 1) As String
            Dim colors(n - 1) As String

            For i = 1 To n
                Dim m As Mask = m_masks.b.Item(i)
                files(i - 1) = m.Filename
                colors(i - 1) = m.ColorName
            Next
            ' Index 1 is the second mask; UpdateMaskColors makes combo 2 visible only when it
            ' finds at least two masks.
            colors(1) = UcLibColorCombo2.Couleur()

            m_masks.b.Clear()

            For i = 0 To n - 1
                Dim m As Mask = New Mask
                m.Filename = files(i)
                m.ColorName = colors(i)
                m_masks.b.Add(m)
            Next

            UpdateMaskColors()
        End If
    End Sub

    ''' <summary>
    ''' When either combo begins a palette change, RefreshColors is called on the other, keeping the
    ''' two combos in step.
    ''' </summary>
    Private Sub UcLibColorCombo1_PaletteChanged() Handles UcLibColorCombo1.BeginPaletteChanged
        UcLibColorCombo2.RefreshColors()
    End Sub

    Private Sub UcLibColorCombo2_PaletteChanged() Handles UcLibColorCombo2.BeginPaletteChanged
        UcLibColorCombo1.RefreshColors()
    End Sub

End Class
