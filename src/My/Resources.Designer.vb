Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The bitmaps of My\Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("CD_Ejector.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property Logoff_Up() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("Logoff_Up"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Logoff_Over() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("Logoff_Over"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Shutdown_Up() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("Shutdown_Up"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Shutdown_Over() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("Shutdown_Over"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Restart_Up() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("Restart_Up"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Restart_Over() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("Restart_Over"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CD_Ejector_Final_bg() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("CD_Ejector_Final_bg"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
