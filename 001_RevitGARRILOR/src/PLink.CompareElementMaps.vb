' The ordering AllElementMaps.Sort uses (PLink.MapsFileAndGrid.vb) so that maps with the same SortingParameter stand together.
Partial Public Class PLink
    Private Function CompareElementMaps(ByVal x As ElementMap, ByVal y As ElementMap) As Integer
        Return String.Compare(x.SortingParameter, y.SortingParameter, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
