' Editing panel for one button object: it copies the button's text, colours, border, font, icon
' and size settings from an OBJSimpleButton into Windows Forms controls, and writes each user
' change back to that object. The constructor links the panel to the object wrapper and fetches
' the kernel and the application language. Init, or Reset when another object is shown, then fills
' every control once through FilljQButtonTab and only afterwards sets m_blnInitDone. The list,
' radio and icon-colour handlers test that flag, so the selections made while filling are not
' taken as edits. Each edit follows the same order: push an undo entry on the kernel, update the
' model, tell the kernel what changed, then call ReGenerate. Changes that can alter the button's
' size also report a size change, and three of them then call PlaceFloatingBoxs.
Imports LMHypKernelWrp11
Imports LanneTec

Public Class TabSimpleButton
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Wrapper for the object being edited. PushUndoModifyObject receives it, and its objectname
    ''' identifies the object to ReflectPropertyChange and ReflectSizeChange.
    ''' </summary>
    Public m_objwrp As CLMObject
    ''' <summary>
    ''' Filled by m_objwrp.GetKernel in the constructor. Reset swaps the model and wrapper but keeps
    ''' this kernel.
    ''' </summary>
    Public m_kernel As CLMKernel
    ''' <summary>
    ''' Language part of the application language string, taken from before the hyphen when the
    ''' constructor splits it.
    ''' </summary>
    Public lang As String
    ''' <summary>
    ''' Sub-language part of the same string, taken from after the hyphen.
    ''' </summary>
    Public slang As String
    ''' <summary>
    ''' Button model. FilljQButtonTab reads its public fields, and the change handlers write them.
    ''' Each write is followed by ReGenerate.
    ''' </summary>
    Public m_obj As OBJSimpleButton

    ''' <summary>
    ''' Stays False while Init fills the controls, so guarded handlers ignore the change events that
    ''' filling raises. Init sets it True only at its very end, and Reset clears it again before
    ''' refilling.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' File picker helper used by butFNSelUp_Click. FilljQButtonTab gives it the kernel before any
    ''' picker call can happen.
    ''' </summary>
    Private OpenFile As New ClassOpenFile
    ''' <summary>
    ''' Source of the localised labels for the position and size lists. The button-size mapping also
    ''' compares list text with these same strings, so both the list entries and the comparisons
    ''' must come from this manager.
    ''' </summary>
    Private ResMan As New System.Resources.ResourceManager("LMSimpleButton.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' Links the panel to a model and its wrapper, then reads the application language. For
    ''' example, 'fr-FR' splits into lang 'fr' and slang 'FR'. The language string must contain a
    ''' hyphen, because asplit(1) is read without a check. No control shows model data until Init is
    ''' called.
    ''' </summary>
    Public Sub New(objmanage As OBJSimpleButton, obj As CLMObject)
        m_obj = objmanage
        m_objwrp = obj
        ' GetKernel fills m_kernel through its argument. Every later kernel call in this class
        ' depends on this step.
        m_objwrp.GetKernel(m_kernel)
        Dim aLang As String
        m_kernel.GetAppliactionLanguage(aLang)
        Dim asplit() As String = aLang.Split("-"c)
        lang = asplit(0)
        slang = asplit(1)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Runs over the control collection only after InitializeComponent has created it.
        LMInitControls(Controls)
    End Sub

    ''' <summary>
    ''' Set-up that runs at most once per model. The name/alt control is initialised first, then all
    ''' other controls are filled. The flag is raised last, so every selection made inside
    ''' FilljQButtonTab reaches the guarded handlers while they still exit early, and no undo entry
    ''' is pushed for it.
    ''' </summary>
    Public Sub Init()
        'lance entierement l'initial sauf s'il a deja ete fait
        If (m_blnInitDone = True) Then
            Exit Sub
        End If
        ' The name/alt control receives the kernel, the wrapper and the model's preset name before
        ' the rest of the page is filled.
        UcManageNameAndAlt1.Init(m_kernel, m_objwrp, m_obj.GetPresetName)
        FilljQButtonTab()
        m_blnInitDone = True
    End Sub

    ''' <summary>
    ''' Points the page at another button and refills it. Clearing the flag first makes Init run
    ''' fully again and keeps the guarded handlers quiet while the lists are rebuilt for the new
    ''' model.
    ''' </summary>
    Public Sub Reset(objmanage As OBJSimpleButton, obj As CLMObject)
        m_blnInitDone = False
        m_obj = objmanage
        m_objwrp = obj
        Init()
    End Sub

    ''' <summary>
    ''' Regenerates the model only, without notifying the kernel of any property or size change.
    ''' </summary>
    Private Sub RedrawPage()
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' Full redraw for edits that may change the button's size. The kernel is told of both a
    ''' property change and a size change for this object name before the model regenerates. The
    ''' text, icon size, button size, border thickness and border radius edits use it.
    ''' </summary>
    Private Sub RedrawObject()
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_kernel.ReflectSizeChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' Copies every model field into its control. Each list is cleared before it is filled, so
    ''' repeated calls through Reset do not add duplicate entries. It runs only from Init, while
    ''' m_blnInitDone is False.
    ''' </summary>
    Private Sub FilljQButtonTab()
        ' OpenFile needs the kernel before butFNSelUp_Click can call GetImageFile.
        OpenFile.m_kernel = m_kernel

        ' The text box starts with the model's text. Edits reach the model only through
        ' txtRaised_LostFocus.
        txtRaised.Text = m_obj.m_text

        ' Each colour picker gets the kernel through Init before its HideTrans and Couleur are set
        ' from the model.
        UCStyleCSS1.Init(m_kernel)
        UCStyleCSS1.HideTrans = False
        UCStyleCSS1.Couleur = m_obj.m_Color

        UCBorderStyleCSS.Init(m_kernel)
        UCBorderStyleCSS.HideTrans = False
        UCBorderStyleCSS.Couleur = m_obj.m_BorderColor

        ' Thickness choices are the strings '0' to '20'. The model value is selected by matching
        ' it against those strings, and BorderThicknessComboBox_SelectedIndexChanged stores the
        ' chosen string back.
        BorderThicknessComboBox.Items.Clear()

        For I = 0 To 20
            BorderThicknessComboBox.Items.Add(I.ToString)
        Next

        BorderThicknessComboBox.SelectedItem = m_obj.m_BorderThickness

        IconColorSelection.Init(m_kernel)
        IconColorSelection.HideTrans = False
        IconColorSelection.Couleur = m_obj.m_iconColor

        ' Each icon entry pairs a class name, which is matched against m_iconClassName, with a
        ' second code string. The owner-drawn list renders each entry's ToString in the
        ' FontAwesome font. Entries that share a code, such as fa-gear and fa-cog, stay distinct
        ' because selection goes by name.
        IconSelectionComboBox.Items.Clear()
        IconSelectionComboBox.Items.Add(New IconSelection("fa-glass", "000"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-music", "001"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-search", "002"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-envelope-o", "003"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-heart", "004"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-star", "005"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-star-o", "006"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-user", "007"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-film", "008"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-th-large", "009"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-th", "00a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-th-list", "00b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-check", "00c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-times", "00d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-search-plus", "00e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-search-minus", "010"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-power-off", "011"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-signal", "012"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-gear", "013"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-cog", "013"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-trash-o", "014"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-home", "015"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-file-o", "016"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-clock-o", "017"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-road", "018"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-download", "019"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-circle-o-down", "01a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-circle-o-up", "01b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-inbox", "01c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-play-circle-o", "01d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-rotate-right", "01e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-refresh", "021"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-list-alt", "022"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-lock", "023"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-flag", "024"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-headphones", "025"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-volume-off", "026"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-volume-down", "027"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-volume-up", "028"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-qrcode", "029"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-barcode", "02a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-tag", "02b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-tags", "02c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-book", "02d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bookmark", "02e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-print", "02f"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-camera", "030"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-font", "031"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bold", "032"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-italic", "033"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-text-height", "034"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-text-width", "035"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-align-left", "036"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-align-center", "037"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-align-right", "038"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-align-justify", "039"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-list", "03a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-dedent", "03b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-indent", "03c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-video-camera", "03d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-picture-o", "03e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-pencil", "040"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-map-marker", "041"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-adjust", "042"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-tint", "043"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-edit", "044"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-share-square-o", "045"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-check-square-o", "046"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrows", "047"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-step-backward", "048"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-fast-backward", "049"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-backward", "04a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-play", "04b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-pause", "04c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-stop", "04d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-forward", "04e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-fast-forward", "050"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-step-forward", "051"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-eject", "052"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chevron-left", "053"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chevron-right", "054"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-plus-circle", "055"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-minus-circle", "056"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-times-circle", "057"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-check-circle", "058"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-question-circle", "059"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-info-circle", "05a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-crosshairs", "05b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-times-circle-o", "05c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-check-circle-o", "05d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-ban", "05e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-left", "060"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-right", "061"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-up", "062"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-down", "063"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-mail-forward", "064"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-expand", "065"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-compress", "066"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-plus", "067"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-minus", "068"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-asterisk", "069"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-exclamation-circle", "06a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-gift", "06b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-leaf", "06c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-fire", "06d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-eye", "06e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-eye-slash", "070"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-warning", "071"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-plane", "072"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-calendar", "073"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-random", "074"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-comment", "075"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-magnet", "076"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chevron-up", "077"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chevron-down", "078"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-retweet", "079"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-shopping-cart", "07a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-folder", "07b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-folder-open", "07c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrows-v", "07d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrows-h", "07e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bar-chart-o", "080"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-twitter-square", "081"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-facebook-square", "082"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-camera-retro", "083"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-key", "084"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-gears", "085"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-comments", "086"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-thumbs-o-up", "087"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-thumbs-o-down", "088"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-star-half", "089"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-heart-o", "08a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sign-out", "08b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-linkedin-square", "08c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-thumb-tack", "08d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-external-link", "08e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sign-in", "090"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-trophy", "091"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-github-square", "092"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-upload", "093"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-lemon-o", "094"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-phone", "095"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-square-o", "096"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bookmark-o", "097"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-phone-square", "098"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-twitter", "099"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-facebook", "09a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-github", "09b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-unlock", "09c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-credit-card", "09d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-rss", "09e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-hdd-o", "0a0"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bullhorn", "0a1"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bell", "0f3"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-certificate", "0a3"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-hand-o-right", "0a4"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-hand-o-left", "0a5"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-hand-o-up", "0a6"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-hand-o-down", "0a7"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-circle-left", "0a8"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-circle-right", "0a9"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-circle-up", "0aa"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-circle-down", "0ab"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-globe", "0ac"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-wrench", "0ad"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-tasks", "0ae"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-filter", "0b0"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-briefcase", "0b1"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrows-alt", "0b2"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-group", "0c0"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chain", "0c1"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-cloud", "0c2"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-flask", "0c3"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-cut", "0c4"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-copy", "0c5"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-paperclip", "0c6"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-save", "0c7"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-square", "0c8"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bars", "0c9"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-list-ul", "0ca"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-list-ol", "0cb"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-strikethrough", "0cc"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-underline", "0cd"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-table", "0ce"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-magic", "0d0"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-truck", "0d1"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-pinterest", "0d2"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-pinterest-square", "0d3"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-google-plus-square", "0d4"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-google-plus", "0d5"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-money", "0d6"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-caret-down", "0d7"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-caret-up", "0d8"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-caret-left", "0d9"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-caret-right", "0da"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-columns", "0db"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-unsorted", "0dc"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sort-down", "0dd"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sort-up", "0de"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-envelope", "0e0"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-linkedin", "0e1"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-rotate-left", "0e2"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-legal", "0e3"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-dashboard", "0e4"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-comment-o", "0e5"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-comments-o", "0e6"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-flash", "0e7"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sitemap", "0e8"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-umbrella", "0e9"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-paste", "0ea"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-lightbulb-o", "0eb"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-exchange", "0ec"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-cloud-download", "0ed"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-cloud-upload", "0ee"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-user-md", "0f0"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-stethoscope", "0f1"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-suitcase", "0f2"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bell-o", "0a2"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-coffee", "0f4"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-cutlery", "0f5"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-file-text-o", "0f6"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-building-o", "0f7"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-hospital-o", "0f8"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-ambulance", "0f9"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-medkit", "0fa"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-fighter-jet", "0fb"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-beer", "0fc"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-h-square", "0fd"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-plus-square", "0fe"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-angle-double-left", "100"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-angle-double-right", "101"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-angle-double-up", "102"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-angle-double-down", "103"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-angle-left", "104"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-angle-right", "105"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-angle-up", "106"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-angle-down", "107"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-desktop", "108"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-laptop", "109"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-tablet", "10a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-mobile-phone", "10b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-circle-o", "10c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-quote-left", "10d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-quote-right", "10e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-spinner", "110"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-circle", "111"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-mail-reply", "112"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-github-alt", "113"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-folder-o", "114"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-folder-open-o", "115"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-smile-o", "118"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-frown-o", "119"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-meh-o", "11a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-gamepad", "11b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-keyboard-o", "11c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-flag-o", "11d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-flag-checkered", "11e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-terminal", "120"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-code", "121"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-reply-all", "122"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-star-half-empty", "123"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-location-arrow", "124"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-crop", "125"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-code-fork", "126"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-unlink", "127"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-question", "128"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-info", "129"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-exclamation", "12a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-superscript", "12b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-subscript", "12c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-eraser", "12d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-puzzle-piece", "12e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-microphone", "130"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-microphone-slash", "131"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-shield", "132"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-calendar-o", "133"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-fire-extinguisher", "134"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-rocket", "135"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-maxcdn", "136"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chevron-circle-left", "137"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chevron-circle-right", "138"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chevron-circle-up", "139"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-chevron-circle-down", "13a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-html5", "13b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-css3", "13c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-anchor", "13d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-unlock-alt", "13e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bullseye", "140"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-ellipsis-h", "141"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-ellipsis-v", "142"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-rss-square", "143"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-play-circle", "144"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-ticket", "145"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-minus-square", "146"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-minus-square-o", "147"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-level-up", "148"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-level-down", "149"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-check-square", "14a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-pencil-square", "14b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-external-link-square", "14c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-share-square", "14d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-compass", "14e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-toggle-down", "150"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-toggle-up", "151"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-toggle-right", "152"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-euro", "153"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-gbp", "154"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-dollar", "155"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-rupee", "156"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-cny", "157"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-ruble", "158"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-won", "159"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bitcoin", "15a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-file", "15b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-file-text", "15c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sort-alpha-asc", "15d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sort-alpha-desc", "15e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sort-amount-asc", "160"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sort-amount-desc", "161"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sort-numeric-asc", "162"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sort-numeric-desc", "163"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-thumbs-up", "164"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-thumbs-down", "165"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-youtube-square", "166"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-youtube", "167"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-xing", "168"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-xing-square", "169"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-youtube-play", "16a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-dropbox", "16b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-stack-overflow", "16c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-instagram", "16d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-flickr", "16e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-adn", "170"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bitbucket", "171"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bitbucket-square", "172"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-tumblr", "173"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-tumblr-square", "174"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-long-arrow-down", "175"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-long-arrow-up", "176"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-long-arrow-left", "177"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-long-arrow-right", "178"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-apple", "179"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-windows", "17a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-android", "17b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-linux", "17c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-dribbble", "17d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-skype", "17e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-foursquare", "180"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-trello", "181"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-female", "182"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-male", "183"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-gittip", "184"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-sun-o", "185"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-moon-o", "186"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-archive", "187"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-bug", "188"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-vk", "189"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-weibo", "18a"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-renren", "18b"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-pagelines", "18c"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-stack-exchange", "18d"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-circle-o-right", "18e"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-arrow-circle-o-left", "190"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-toggle-left", "191"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-dot-circle-o", "192"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-wheelchair", "193"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-vimeo-square", "194"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-turkish-lira", "195"))
        IconSelectionComboBox.Items.Add(New IconSelection("fa-plus-square-o", "196"))

        ' Selects the first entry whose Name equals the model's class name. With no match, the
        ' list keeps the -1 index left by Items.Clear, so no icon appears selected and the model
        ' keeps its value.
        For I = 0 To IconSelectionComboBox.Items.Count - 1
            ' Items are held as Object, so Name is resolved late, at run time.
            If IconSelectionComboBox.Items(I).Name = m_obj.m_iconClassName Then
                IconSelectionComboBox.SelectedIndex = I
                Exit For
            End If
        Next

        'Changes icon position
        IconPositionSelection.Items.Clear()
        ' Item order runs against the TextPosition values: index 0 is no text (NONE = 2), 1 is
        ' bottom (BOTTOM = 1) and 2 is top (TOP = 0), so the index is 2 - m_textPos.
        IconPositionSelection.Items.Add(ResMan.GetObject("RES_NO_TEXT"))
        IconPositionSelection.Items.Add(ResMan.GetObject("RES_BOTTOM"))
        IconPositionSelection.Items.Add(ResMan.GetObject("RES_TOP"))
        ' An m_textPos outside 0 to 2 gives an index outside the three items, and ComboBox rejects
        ' that with an ArgumentOutOfRangeException.
        IconPositionSelection.SelectedIndex = 2 - m_obj.m_textPos

        ' Icon sizes are stored 1-based. m_iconSize 1 (very small) selects index 0 and 5 (very
        ' big) selects index 4. IconSizeSelection_SelectedIndexChanged adds the 1 back, and a
        ' stored size of 0 would give index -1, which clears the selection.
        IconSizeSelection.Items.Clear()
        IconSizeSelection.Items.Add(ResMan.GetObject("RES_VERY_SMALL"))
        IconSizeSelection.Items.Add(ResMan.GetObject("RES_SMALL"))
        IconSizeSelection.Items.Add(ResMan.GetObject("RES_NORMAL"))
        IconSizeSelection.Items.Add(ResMan.GetObject("RES_BIG"))
        IconSizeSelection.Items.Add(ResMan.GetObject("RES_VERY_BIG"))
        IconSizeSelection.SelectedIndex = m_obj.m_iconSize - 1


        ' Custom comes first, so list indices line up with the 0 to 5 codes of m_buttonSize.
        ' setButtonSizeSelectionIndex still picks the entry by its text rather than by its index.
        ButtonSizeSelection.Items.Clear()
        ButtonSizeSelection.Items.Add(ResMan.GetObject("RES_CUSTOM"))
        ButtonSizeSelection.Items.Add(ResMan.GetObject("RES_VERY_SMALL"))
        ButtonSizeSelection.Items.Add(ResMan.GetObject("RES_SMALL"))
        ButtonSizeSelection.Items.Add(ResMan.GetObject("RES_NORMAL"))
        ButtonSizeSelection.Items.Add(ResMan.GetObject("RES_BIG"))
        ButtonSizeSelection.Items.Add(ResMan.GetObject("RES_VERY_BIG"))
        setButtonSizeSelectionIndex()

        'setting icon Type
        If m_obj.m_iconType = OBJSimpleButton.IconType.ICON Then
            IconPanel.Visible = True
            IconSizeSelection.Visible = True
            iconSizeLabel.Visible = True
            ImagePanel.Visible = False
            IconSelectionComboBox.Visible = True
            IconColorSelection.Visible = True
            LibraryRadio.Checked = True
            ImageRadio.Checked = False
            NoneRadio.Checked = False

        ElseIf m_obj.m_iconType = OBJSimpleButton.IconType.IMAGE Then
            IconPanel.Visible = True
            IconSizeSelection.Visible = True
            iconSizeLabel.Visible = True
            ImagePanel.Visible = True
            IconSelectionComboBox.Visible = False
            IconColorSelection.Visible = False
            LibraryRadio.Checked = False
            ImageRadio.Checked = True
            NoneRadio.Checked = False


        ElseIf m_obj.m_iconType = OBJSimpleButton.IconType.NONE Then
            IconPanel.Visible = False
            IconSizeSelection.Visible = False
            iconSizeLabel.Visible = False
            LibraryRadio.Checked = False
            ImageRadio.Checked = False
            NoneRadio.Checked = True


        End If
        ' The image path is shown whatever the icon type, so a chosen path stays in view after
        ' switching away from IMAGE and back.
        txtFilename.Text = m_obj.m_iconImgSrc

        ' NumericUpDown accepts only values between its Minimum and Maximum. A model radius
        ' outside that range makes this assignment throw.
        BorderRadiusNumericUpDown.Value = m_obj.m_borderRadius

    End Sub

    ''' <summary>
    ''' Finds the list entry for m_buttonSize by turning the code into its resource text and then
    ''' searching the list for that text. For example, m_buttonSize 3 gives the RES_NORMAL text,
    ''' which is found at index 3. A code outside 0 to 5 leaves aButtonSize empty, nothing matches,
    ''' and index 0 (Custom) is selected.
    ''' </summary>
    Private Sub setButtonSizeSelectionIndex()
        '0->custom, 1->very small, 2->small, 3->normal, 4->big, 5->very big
        Dim aButtonSize As String = ""
        Select Case m_obj.m_buttonSize
            Case 0
                aButtonSize = ResMan.GetObject("RES_CUSTOM")
            Case 1
                aButtonSize = ResMan.GetObject("RES_VERY_SMALL")
            Case 2
                aButtonSize = ResMan.GetObject("RES_SMALL")
            Case 3
                aButtonSize = ResMan.GetObject("RES_NORMAL")
            Case 4
                aButtonSize = ResMan.GetObject("RES_BIG")
            Case 5
                aButtonSize = ResMan.GetObject("RES_VERY_BIG")
        End Select
        ' Starting at 0 makes Custom the fallback when no text matches.
        Dim asel As Integer = 0
        For I = 0 To ButtonSizeSelection.Items.Count - 1
            ' Both sides are Objects, so this equality is decided at run time as a string
            ' comparison.
            If ButtonSizeSelection.Items(I) = aButtonSize Then
                asel = I
                Exit For
            End If
        Next
        ButtonSizeSelection.SelectedIndex = asel
    End Sub

    ''' <summary>
    ''' Reverse of setButtonSizeSelectionIndex. The selected text is compared with each resource
    ''' string in turn, and the first match gives the code passed to setButtonSize. Text that
    ''' matches none of them falls back to 0 (Custom). A selection must exist, because SelectedIndex
    ''' -1 makes the Items lookup throw.
    ''' </summary>
    Private Sub setButtonSizeSelection()
        '0->custom, 1->very small, 2->small, 3->normal, 4->big, 5->very big
        Dim aButtonSize As String = ""
        Dim aasel As Integer = 0
        ' The selected entry's label, as an Object, is compared with the resource strings below.
        Dim val = ButtonSizeSelection.Items(ButtonSizeSelection.SelectedIndex)
        If val = ResMan.GetObject("RES_CUSTOM") Then
            aasel = 0
        ElseIf val = ResMan.GetObject("RES_VERY_SMALL") Then
            aasel = 1
        ElseIf val = ResMan.GetObject("RES_SMALL") Then
            aasel = 2
        ElseIf val = ResMan.GetObject("RES_NORMAL") Then
            aasel = 3
        ElseIf val = ResMan.GetObject("RES_BIG") Then
            aasel = 4
        ElseIf val = ResMan.GetObject("RES_VERY_BIG") Then
            aasel = 5
        End If
        ' The size goes through setButtonSize instead of a direct field write.
        ' ButtonSizeSelection_SelectedIndexChanged rereads m_iconSize right after this call.
        m_obj.setButtonSize(aasel)
    End Sub

    ''' <summary>
    ''' Enter commits the text through the same path as leaving the box. Escape drops the edit by
    ''' reloading the model's text and placing the caret at the end.
    ''' </summary>
    Private Sub txtRaised_KeyUp(sender As Object, e As KeyEventArgs) Handles txtRaised.KeyUp

        If e.KeyCode = Keys.Enter Then
            ' Passing Nothing works because the LostFocus handler reads neither argument. If the
            ' text is unchanged, that handler returns without an undo entry.
            txtRaised_LostFocus(Nothing, Nothing)
        End If

        If e.KeyCode = Keys.Escape Then
            txtRaised.Text = m_obj.m_text
            txtRaised.SelectionStart = txtRaised.Text.Length
        End If

    End Sub

    ''' <summary>
    ''' Each time the box gains focus it is reloaded from the model, so any text left uncommitted
    ''' from an earlier edit is replaced.
    ''' </summary>
    Private Sub txtRaised_GotFocus(sender As Object, e As EventArgs) Handles txtRaised.GotFocus
        txtRaised.Text = m_obj.m_text
    End Sub

    ''' <summary>
    ''' Commits the text box to m_text. Unchanged text returns before the undo push, so merely
    ''' tabbing through the box adds no undo step. Any exception from the undo push, the assignment
    ''' or the redraw is swallowed. If it happens after the assignment, m_text keeps the new text.
    ''' </summary>
    Private Sub txtRaised_LostFocus(sender As Object, e As EventArgs) Handles txtRaised.LostFocus
        Try

            If m_obj.m_text = txtRaised.Text Then Exit Sub

            ' The undo entry is pushed before m_text changes. Every handler here that edits the
            ' model keeps this order.
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_obj.m_text = txtRaised.Text

            ' New text can change the button's size, so the full RedrawObject is used.
            RedrawObject()
        Catch

        End Try
    End Sub


    ''' <summary>
    ''' Button colour. Unlike the list handlers, this one has no m_blnInitDone check, and it reports
    ''' only a property change, not a size change.
    ''' </summary>
    Private Sub UCStyleCSS1_SettingChanged() Handles UCStyleCSS1.SettingChanged
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_obj.m_Color = UCStyleCSS1.Couleur
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' Border colour, handled the same way as the button colour: undo first, then the field, a
    ''' property-only notification and a regeneration.
    ''' </summary>
    Private Sub UCBorderStyleCSS_SettingChanged() Handles UCBorderStyleCSS.SettingChanged
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_obj.m_BorderColor = UCBorderStyleCSS.Couleur
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' Font choice for the button text. The undo entry is pushed before the dialog opens, so one is
    ''' recorded even when the user keeps the same font. The CLogFont built with empty values is
    ''' replaced at once by the model's font. The dialog works on that font's fontcolorStr, and
    ''' afont is then written back to m_textFont before the redraw.
    ''' </summary>
    Private Sub ButPrjH1_Click(sender As Object, e As EventArgs) Handles ButPrjH1.Click
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Dim afont As LMUtilRes11.CLogFont
        afont = New LMUtilRes11.CLogFont("", 0, 0)
        afont = m_obj.m_textFont
        Dim fCfont As New FormChooseFont(m_kernel)
        fCfont.ChooseFontStr(afont.fontcolorStr)
        ' The dialog is disposed as soon as ChooseFontStr returns and before the model is written.
        fCfont.Dispose()

        m_obj.m_textFont = afont
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' Pushes an undo entry and redraws without changing any model field.
    ''' </summary>
    Private Sub UcLibColorActive_SettingChanged()
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' Owner-draw for the icon list. Each item's ToString is drawn in black, FontAwesome 16 pt, two
    ''' pixels below the top of its bounds. Index -1, the case with no item to draw, gets only the
    ''' background. The font is created and disposed within each call, so it never outlives one
    ''' paint.
    ''' </summary>
    Private Sub ComboBox1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles IconSelectionComboBox.DrawItem

        e.DrawBackground()
        Dim fnt As Font = New Font("FontAwesome", 16, FontStyle.Regular, GraphicsUnit.Point, Byte.MinValue)
        If e.Index <> -1 Then
            e.Graphics.DrawString(IconSelectionComboBox.Items(e.Index).ToString(), fnt, Brushes.Black, e.Bounds.X, e.Bounds.Y + 2)
        End If
        fnt.Dispose()

    End Sub

    ''' <summary>
    ''' The guard stops the selection of the model's icon in FilljQButtonTab from pushing an undo
    ''' entry. Later selections store the entry's Name as the icon class and report only a property
    ''' change.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles IconSelectionComboBox.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        ' SelectedItem is an Object, so Name is resolved at run time.
        m_obj.m_iconClassName = IconSelectionComboBox.SelectedItem.Name
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' Icon colour. It is guarded like the list handlers, so setting Couleur while the page fills
    ''' is not recorded.
    ''' </summary>
    Private Sub IconColorSelection_SettingChanged() Handles IconColorSelection.SettingChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_obj.m_iconColor = IconColorSelection.Couleur
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' The index maps back to TextPosition as 2 - index, the reverse of FilljQButtonTab. Only a
    ''' property change is reflected.
    ''' </summary>
    Private Sub IconPositionSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles IconPositionSelection.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_obj.m_textPos = 2 - IconPositionSelection.SelectedIndex


        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' Maps index 0 to 4 back to icon size 1 to 5 through setIconSize. This handler also runs
    ''' whenever ButtonSizeSelection_SelectedIndexChanged changes this list's index. In that case it
    ''' pushes its own undo entry and redraws a second time.
    ''' </summary>
    Private Sub IconSizeSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles IconSizeSelection.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_obj.setIconSize(IconSizeSelection.SelectedIndex + 1)
        ' Icon size can change the button's size, hence the full RedrawObject.
        RedrawObject()
    End Sub

    ''' <summary>
    ''' Asks for an image file, starting from the current path. An empty result or the same path
    ''' returns with no undo entry and no change. There is no init guard, because this runs only on
    ''' a click or from ImageRadio_CheckedChanged.
    ''' </summary>
    Private Sub butFNSelUp_Click(sender As Object, e As EventArgs) Handles butFNSelUp.Click
        Dim aFileName As String = OpenFile.GetImageFile(Me.Parent, txtFilename.Text, True)
        If aFileName = "" Then Exit Sub
        If aFileName = txtFilename.Text Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        txtFilename.Text = aFileName
        ' The model copies the text box just set, so the displayed path and m_iconImgSrc always
        ' match after a pick.
        m_obj.m_iconImgSrc = txtFilename.Text
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_obj.ReGenerate()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the radio that loses its check as well as for the one that gains
    ''' it. Only the newly checked radio acts, so one switch gives one undo entry and one
    ''' regeneration.
    ''' </summary>
    Private Sub LibraryRadio_CheckedChanged(sender As Object, e As EventArgs) Handles LibraryRadio.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        If LibraryRadio.Checked Then
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            IconPanel.Visible = True
            IconSizeSelection.Visible = True
            iconSizeLabel.Visible = True
            ImagePanel.Visible = False
            IconSelectionComboBox.Visible = True
            IconColorSelection.Visible = True
            m_obj.m_iconType = OBJSimpleButton.IconType.ICON
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
            m_obj.ReGenerate()
        End If
    End Sub

    ''' <summary>
    ''' Switching to an image shows the image panel and hides the library list and the icon colour
    ''' picker, as in the IMAGE branch of FilljQButtonTab.
    ''' </summary>
    Private Sub ImageRadio_CheckedChanged(sender As Object, e As EventArgs) Handles ImageRadio.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        If ImageRadio.Checked Then
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            IconPanel.Visible = True
            IconSizeSelection.Visible = True
            iconSizeLabel.Visible = True
            ImagePanel.Visible = True
            IconSelectionComboBox.Visible = False
            IconColorSelection.Visible = False
            m_obj.m_iconType = OBJSimpleButton.IconType.IMAGE
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
            m_obj.ReGenerate()


            ' With no image chosen yet, the file picker opens at once. Choosing a file there
            ' pushes a second undo entry and regenerates again. Cancelling leaves the type as
            ' IMAGE with an empty path.
            If m_obj.m_iconImgSrc = "" Then
                butFNSelUp_Click(sender, e)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Hides only the icon panel and the size controls. The image panel and the icon list keep
    ''' their state, matching the NONE branch of FilljQButtonTab.
    ''' </summary>
    Private Sub NoneRadio_CheckedChanged(sender As Object, e As EventArgs) Handles NoneRadio.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        If NoneRadio.Checked Then
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            IconPanel.Visible = False
            IconSizeSelection.Visible = False
            iconSizeLabel.Visible = False
            m_obj.m_iconType = OBJSimpleButton.IconType.NONE
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
            m_obj.ReGenerate()
        End If
    End Sub

    ''' <summary>
    ''' Stores the new size code, then moves IconSizeSelection to the model's current m_iconSize,
    ''' which is read back after setButtonSize. For example, m_iconSize 4 selects index 3. Because
    ''' the flag is set, a changed index there runs IconSizeSelection_SelectedIndexChanged before
    ''' this handler continues. PlaceFloatingBoxs comes last, after the size change has been
    ''' reported.
    ''' </summary>
    Private Sub ButtonSizeSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ButtonSizeSelection.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        setButtonSizeSelection()
        ' An m_iconSize outside 1 to 5 would give an index outside the list and throw.
        IconSizeSelection.SelectedIndex = m_obj.m_iconSize - 1
        RedrawObject()
        m_kernel.PlaceFloatingBoxs()
    End Sub

    ''' <summary>
    ''' Stores the chosen text, '0' to '20', as the thickness. A thicker border can change the
    ''' button's size, hence RedrawObject and then PlaceFloatingBoxs.
    ''' </summary>
    Private Sub BorderThicknessComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BorderThicknessComboBox.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_obj.m_BorderThickness = BorderThicknessComboBox.SelectedItem.ToString()
        RedrawObject()
        m_kernel.PlaceFloatingBoxs()
    End Sub

    ''' <summary>
    ''' Copies the NumericUpDown's Decimal Value into m_borderRadius. It then redraws and places the
    ''' floating boxes in the same order as the thickness handler.
    ''' </summary>
    Private Sub BorderRadiusNumericUpDown_ValueChanged(sender As Object, e As EventArgs)
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_obj.m_borderRadius = BorderRadiusNumericUpDown.Value
        RedrawObject()
        m_kernel.PlaceFloatingBoxs()
    End Sub

    ''' <summary>
    ''' Text and value pair whose ToString returns the text. A list control holding cItem objects
    ''' therefore shows the text, while the value stays available to code.
    ''' </summary>
    Public Class cItem
        Public text As String
        Public value As String
        Public Overrides Function ToString() As String
            Return text
        End Function
        Public Sub New(t As String, v As String)
            text = t
            value = v
        End Sub
    End Class
End Class
