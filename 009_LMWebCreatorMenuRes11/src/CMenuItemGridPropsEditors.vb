' Supplies property-grid editors for menu items whose settings live in script functions and item
' objects rather than in the grid value. The roll-over editor reads the object names from the
' item's OnMouseEnter function and shows them in a drop-down checklist. On OK it writes the
' checked list into both the OnMouseEnter and OnMouseLeave functions of every selected item. The
' event-action editor passes the item's event names and descriptions to a drop-down control, which
' saves itself on OK. The converter lets the grid expand items only when every selected item has
' IsOverride set, and all three receive a multi-selection as an Array in context.Instance.
Imports System.Drawing.Design
Imports System.ComponentModel

Imports LMHYPMENUWRP11
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports LanneTec
Public Class CMenuItemRollOverEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

        ' DropDown makes the grid show an arrow button, and EditValue then hosts the control
        ' through the editor service.
        Return UITypeEditorEditStyle.DropDown

    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim pc As NETComClassMenuItem
        Dim menu As CLMMenu
        Dim sltems As Object = "", szrollover() As String
        Dim es As IWindowsFormsEditorService

        es = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        Dim sr As New UCRollOver
        'récupère les items actifs
        If TypeOf context.Instance Is Array Then
            ' With several items selected, the first one supplies the kernel, menu and property
            ' grid for the whole edit.
            pc = CType(CType(context.Instance, Array)(0), NETComClassMenuItem)
        Else
            pc = CType(context.Instance, NETComClassMenuItem)
        End If
        Dim kern As LMHypKernelWrp11.CLMKernel = pc.m_kernel
        menu = pc.m_menu
        ' Function names are built from the menu ObjectName, "_", the logical name and an event
        ' suffix, so menu "M1" and item "Home" give "M1_Home_OnMouseEnter".
        sltems = "_" & pc.m_menuItem.LogicalName
        Dim oScriptParser As New LMScriptParserPrj11.CLMScriptParser10Class
        Dim fct As String

        ' Current roll-overs are read only for a single item; with a multi-selection, szrollover
        ' is still Nothing when it is passed to Init.
        If Not TypeOf context.Instance Is Array Then

            ' récupération de RollOverObjets
            fct = CType(menu.ObjectName + sltems + "_OnMouseEnter", String)

            oScriptParser.GetRollOverObjectsInFunction(kern.LMScript, fct, szrollover)
        End If
        sr.Init(es, kern, szrollover)

        Dim cls As New PositionDlgInPropertygrid
        cls.Position(pc.m_propertygrid, sr)
        ' ShowDialog blocks until the control closes, so DialogResult can be read right after it.
        es.ShowDialog(sr)
        If sr.DialogResult = DialogResult.OK Then
            ' Rebuilt from the checklist: three checked entries grow the array to indexes 0 to 2,
            ' while no checked entries leave the loop at 0 to -1 and szrollover stays Nothing.
            szrollover = Nothing
            For i = 0 To CType(sr.lbRollOver.CheckedItemsCount - 1, Integer)
                ReDim Preserve szrollover(CType(i, Int32))
                szrollover(CType(i, Int32)) = sr.lbRollOver.GetCheckedItem(i)
            Next

            ' Each selected item gets the same checked list, under function names built from its
            ' own menu and logical name, written into the first item's kernel script.
            If TypeOf context.Instance Is Array Then
                Dim ar As Array = CType(context.Instance, Array)
                For i = 0 To ar.Length - 1
                    pc = CType(ar(i), NETComClassMenuItem)
                    menu = pc.m_menu
                    sltems = "_" & pc.m_menuItem.LogicalName
                    fct = CType(menu.ObjectName + sltems + "_OnMouseEnter", String)
                    'affecte les itemscochés au ScriptPareser
                    oScriptParser.SetRollOverObjectsInFunction(kern.LMScript, fct, szrollover, -1, kern.LMScript)
                    ' The leave function receives the same list as the enter function and differs
                    ' only in the fourth argument, 0 instead of -1.
                    fct = CType(menu.ObjectName + sltems + "_OnMouseLeave", String)
                    oScriptParser.SetRollOverObjectsInFunction(kern.LMScript, fct, szrollover, 0, kern.LMScript)
                Next
            Else
                pc = CType(context.Instance, NETComClassMenuItem)
                menu = pc.m_menu
                sltems = "_" & pc.m_menuItem.LogicalName
                fct = CType(menu.ObjectName + sltems + "_OnMouseEnter", String)
                'affecte les itemscochés au ScriptPareser
                oScriptParser.SetRollOverObjectsInFunction(kern.LMScript, fct, szrollover, -1, kern.LMScript)
                fct = CType(menu.ObjectName + sltems + "_OnMouseLeave", String)
                oScriptParser.SetRollOverObjectsInFunction(kern.LMScript, fct, szrollover, 0, kern.LMScript)
            End If
        End If

        sr.Dispose()
        ' The value comes back unchanged because the edit was written straight into the script,
        ' not into the property.
        Return (value)
    End Function

End Class
Public Class CMenuItemEventActionEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

        'Si plusieurs menus sont sélectionnés (arrayobject) alors éditeur par defaut 
        If TypeOf context.Instance Is Array Then
            ' None hides the editor button for a multi-selection, so EditValue, which casts
            ' Instance to a single item, is reached with one item only.
            Return UITypeEditorEditStyle.None
        Else
            Return UITypeEditorEditStyle.DropDown
        End If

    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim pc As NETComClassMenuItem
        Dim menu As CLMMenu
        Dim mnuitem As CLMMenuItem
        Dim sltems As Object = "", evt(), message() As String
        Dim es As IWindowsFormsEditorService

        es = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        pc = CType(context.Instance, NETComClassMenuItem)
        mnuitem = pc.m_menuItem
        menu = pc.m_menu
        sltems = "_" & mnuitem.LogicalName

        ' Both calls fill the arrays passed in, which then go to the control together with the "_"
        ' plus logical name suffix used in function names.
        mnuitem.GetEventsName(evt)
        mnuitem.GetEventsDescription(message)

        Dim sr As New UCEventAction
        sr.Init(es, menu, CType(sltems, String), CType(evt, String()), CType(message, String()))

        Dim cls As New PositionDlgInPropertygrid
        cls.Position(pc.m_propertygrid, sr)
        es.ShowDialog(sr)
        If sr.DialogResult = DialogResult.OK Then
            ' Only OK saves the edited actions; closing the control any other way discards them.
            sr.SaveToObject()

        End If

        sr.Dispose()
        Return (value)
    End Function

End Class
Public Class CExpandableObjectConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function GetProperties(ByVal tdesc As ITypeDescriptorContext, ByVal obj As Object, ByVal attr() As Attribute) As PropertyDescriptorCollection

        If TypeOf tdesc.Instance Is Array Then
            Dim ar As Array = CType(tdesc.Instance, Array)
            For i = 0 To ar.Length - 1
                If Not CType(ar(i), NETComClassMenuItem).m_menuItem.IsOverride Then
                    ' One selected item without IsOverride is enough to show no sub-properties for
                    ' the whole selection.
                    Return Nothing
                End If
            Next
        Else
            If Not CType(tdesc.Instance, NETComClassMenuItem).m_menuItem.IsOverride Then
                Return Nothing
            End If
        End If
        Return MyBase.GetProperties(tdesc, obj, attr)
    End Function
    ''' <summary>
    ''' Applies the same all-items rule so the expand glyph agrees with GetProperties; an empty
    ''' array skips the loop and returns True.
    ''' </summary>
    Public Overrides Function GetPropertiesSupported(ByVal tdesc As System.ComponentModel.ITypeDescriptorContext) As Boolean
        If TypeOf tdesc.Instance Is Array Then
            Dim ar As Array = CType(tdesc.Instance, Array)
            For i = 0 To ar.Length - 1
                If Not CType(ar(i), NETComClassMenuItem).m_menuItem.IsOverride Then
                    Return False
                End If
            Next
            Return True
        Else
            Return CType(tdesc.Instance, NETComClassMenuItem).m_menuItem.IsOverride
        End If
    End Function

End Class
