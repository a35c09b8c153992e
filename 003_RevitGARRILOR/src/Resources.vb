Namespace My.Resources
    ''' <summary>
    ''' The project's resources (Resources.resx): the workbooks the Excel export and the list of
    ''' sheets with revisions are written from.
    ''' </summary>
    Friend Module Resources
        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("Revit.GARRILOR.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property XLParameterWriterData() As Byte()
            Get
                Return CType(resourceMan.GetObject("XLParameterWriterData"), Byte())
            End Get
        End Property

        Friend ReadOnly Property RevisionSheetList() As Byte()
            Get
                Return CType(resourceMan.GetObject("RevisionSheetList"), Byte())
            End Get
        End Property
    End Module
End Namespace
