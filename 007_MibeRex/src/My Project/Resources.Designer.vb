Namespace My.Resources

    ''' <summary>The images and the icon of Resources.resx (blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("MibeRex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property


        Friend ReadOnly Property Daily() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Daily"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property weekly() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("weekly"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Monthly() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Monthly"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PrepView() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PrepView"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Help() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property help1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("help1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DataEntry() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DataEntry"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FindNextAppointment() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FindNextAppointment"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LoginLogo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LoginLogo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Lookup() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lookup"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Organizer() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Organizer"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Proforma() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Proforma"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Exit() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_Exit"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Scheduler_24x24() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Scheduler_24x24"), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module

End Namespace
