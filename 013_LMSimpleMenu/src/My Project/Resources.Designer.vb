Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The button images of the element columns (Resources.resx): add, remove, move up and down,
    '''  and the arrow towards the next level.
    '''</summary>
    Friend Class Resources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LMSimpleMenu.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property plus_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("plus_16x16"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property arrow_up() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_up"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property arrow_down() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_down"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property cross() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cross"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property _next() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_next"), System.Drawing.Bitmap)
            End Get
        End Property
    End Class
End Namespace
