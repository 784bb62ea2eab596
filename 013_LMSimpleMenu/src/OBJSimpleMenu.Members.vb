Imports LMSimpleMenu.Model

' The members of the menu object that its other files use and that were missing: the instance
' manager it registers with, the instance it belongs to and the configuration of that instance.
Partial Public Class OBJSimpleMenu

    Private m_instanceManager As MenuInstanceManager

    ''' <summary>The shared instance the object shows; its name keys the files in the Menu folder.</summary>
    Public Property MenuInstance As MenuInstance

    ''' <summary>The configuration of the instance, shared with the other objects of the instance.</summary>
    Public Property MenuConfiguration As MenuConfiguration

    ''' <summary>The object's paddings as CSS declarations; a side left at 0 takes the padding for all sides.</summary>
    Private Function GetPaddingCSSString() As String
        Dim all As Integer = m_objectwrp.padding
        Dim side = Function(v As Integer) If(v <> 0, v, all).ToString() & "px;"
        Return "padding-top:" & side(m_objectwrp.padding_top) & "padding-right:" & side(m_objectwrp.padding_right) &
            "padding-bottom:" & side(m_objectwrp.padding_bottom) & "padding-left:" & side(m_objectwrp.padding_left)
    End Function
End Class
