Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The icons of the explorer browser (Images.resx): questionMark stands for a file whose own
    '''  icon cannot be had.
    '''</summary>
    Friend Class Images

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LanneTec.Images", GetType(Images).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property questionMark() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("questionMark"), System.Drawing.Icon)
            End Get
        End Property
    End Class
End Namespace
