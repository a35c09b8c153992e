' The conversions SpaceAndZoneToolsForm calls: Revit's internal units to and from display units.
Public Module PowerSuite
    Public Function ConvertFromAPI(ByVal displayUnitType As Autodesk.Revit.DB.DisplayUnitType, ByVal value As Double) As Double
        Return Autodesk.Revit.DB.UnitUtils.ConvertFromInternalUnits(value, displayUnitType)
    End Function
    Public Function ConvertToAPI(ByVal value As Double, ByVal displayUnitType As Autodesk.Revit.DB.DisplayUnitType) As Double
        Return Autodesk.Revit.DB.UnitUtils.ConvertToInternalUnits(value, displayUnitType)
    End Function
End Module
