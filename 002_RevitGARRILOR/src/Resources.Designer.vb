' My.Resources of the bridge: the one resource the code reads (LicenseInfoForm's site-key link), from Resources.resx.
Namespace My.Resources
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Revit.GARRILOR.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _2014RFToolsSiteKeyRegister() As Byte()
            Get
                Return CType(ResourceManager.GetObject("_2014RFToolsSiteKeyRegister"), Byte())
            End Get
        End Property
    End Module
End Namespace
