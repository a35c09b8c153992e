Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports WINDOWS = System.Windows
Imports forms = System.Windows.Forms
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#Region "Methods"

    ''' <summary>
    ''' Maps a parameter-type name typed by the user onto the Revit ParameterType enum member whose
    ''' name equals it once both are lowercased. The input is lowercased once and then tested
    ''' against each Case from top to bottom. Each Case builds its key at call time from the enum
    ''' member's own ToString, so the keys follow the real member names rather than hand-typed text.
    ''' The first matching Case returns at once, because Visual Basic's Select Case never falls
    ''' through to the next branch. Input that matches no Case, including an empty string, yields
    ''' ParameterType.Invalid instead of an exception.
    ''' </summary>
    Private Function ReturnParameterTypeFromName(TempParamTypeName As String) As Autodesk.Revit.DB.ParameterType

        ' Lowercasing the input here and every key below makes the match ignore case, so "LENGTH",
        ' "Length" and "length" all reach the Length case. Both sides go through the same
        ' culture-sensitive String.ToLower, so they are compared under the same rules. Nothing is
        ' trimmed, so " Length" with a leading space matches no Case. Passing Nothing makes this
        ' ToLower call throw a NullReferenceException before any Case is tried.
        Select Case TempParamTypeName.ToLower
            ' Every key is recomputed on each call: the member becomes its name through ToString
            ' and is then lowercased, so this key is "acceleration". A call that ends in Case Else
            ' has built every key in the list first. As long as each Case and its Return name the
            ' same member, the name typed and the member returned always agree.
            Case ParameterType.Acceleration.ToString.ToLower
                Return ParameterType.Acceleration
            Case ParameterType.Angle.ToString.ToLower
                Return ParameterType.Angle
            ' Matching is whole-string equality, not prefix or substring, so "area" returns only
            ' Area. AreaForce, AreaForcePerLength, ReinforcementArea, SectionArea and SurfaceArea
            ' each need their full name typed.
            Case ParameterType.Area.ToString.ToLower
                Return ParameterType.Area
            Case ParameterType.AreaForce.ToString.ToLower
                Return ParameterType.AreaForce
            Case ParameterType.AreaForcePerLength.ToString.ToLower
                Return ParameterType.AreaForcePerLength
            Case ParameterType.BarDiameter.ToString.ToLower
                Return ParameterType.BarDiameter
            Case ParameterType.ColorTemperature.ToString.ToLower
                Return ParameterType.ColorTemperature
            Case ParameterType.CrackWidth.ToString.ToLower
                Return ParameterType.CrackWidth
            Case ParameterType.Currency.ToString.ToLower
                Return ParameterType.Currency
            Case ParameterType.DisplacementDeflection.ToString.ToLower
                Return ParameterType.DisplacementDeflection
            ' Members in this electrical group all carry the Electrical prefix in their names.
            ' "power" alone therefore does not reach ElectricalPower; it matches nothing and ends
            ' at Case Else.
            Case ParameterType.ElectricalApparentPower.ToString.ToLower
                Return ParameterType.ElectricalApparentPower
            Case ParameterType.ElectricalCableTraySize.ToString.ToLower
                Return ParameterType.ElectricalCableTraySize
            Case ParameterType.ElectricalConduitSize.ToString.ToLower
                Return ParameterType.ElectricalConduitSize
            Case ParameterType.ElectricalCurrent.ToString.ToLower
                Return ParameterType.ElectricalCurrent
            Case ParameterType.ElectricalDemandFactor.ToString.ToLower
                Return ParameterType.ElectricalDemandFactor
            Case ParameterType.ElectricalEfficacy.ToString.ToLower
                Return ParameterType.ElectricalEfficacy
            Case ParameterType.ElectricalFrequency.ToString.ToLower
                Return ParameterType.ElectricalFrequency
            Case ParameterType.ElectricalIlluminance.ToString.ToLower
                Return ParameterType.ElectricalIlluminance
            Case ParameterType.ElectricalLuminance.ToString.ToLower
                Return ParameterType.ElectricalLuminance
            Case ParameterType.ElectricalLuminousFlux.ToString.ToLower
                Return ParameterType.ElectricalLuminousFlux
            Case ParameterType.ElectricalLuminousIntensity.ToString.ToLower
                Return ParameterType.ElectricalLuminousIntensity
            Case ParameterType.ElectricalPotential.ToString.ToLower
                Return ParameterType.ElectricalPotential
            Case ParameterType.ElectricalPower.ToString.ToLower
                Return ParameterType.ElectricalPower
            Case ParameterType.ElectricalPowerDensity.ToString.ToLower
                Return ParameterType.ElectricalPowerDensity
            Case ParameterType.ElectricalResistivity.ToString.ToLower
                Return ParameterType.ElectricalResistivity
            Case ParameterType.ElectricalTemperature.ToString.ToLower
                Return ParameterType.ElectricalTemperature
            Case ParameterType.ElectricalWattage.ToString.ToLower
                Return ParameterType.ElectricalWattage
            Case ParameterType.Energy.ToString.ToLower
                Return ParameterType.Energy
            Case ParameterType.FamilyType.ToString.ToLower
                Return ParameterType.FamilyType
            Case ParameterType.FixtureUnit.ToString.ToLower
                Return ParameterType.FixtureUnit
            Case ParameterType.Force.ToString.ToLower
                Return ParameterType.Force
            Case ParameterType.ForceLengthPerAngle.ToString.ToLower
                Return ParameterType.ForceLengthPerAngle
            Case ParameterType.ForcePerLength.ToString.ToLower
                Return ParameterType.ForcePerLength
            ' "hvacairflow" stops here and never reaches the longer HVACAirflow names below,
            ' because each key must equal the whole input. Case order only decides which branch
            ' returns first, and no two keys here are equal once lowercased.
            Case ParameterType.HVACAirflow.ToString.ToLower
                Return ParameterType.HVACAirflow
            Case ParameterType.HVACAirflowDensity.ToString.ToLower
                Return ParameterType.HVACAirflowDensity
            ' Names with an underscore must be typed with it. "hvacairflow_dividedbycoolingload"
            ' reaches this case, while the same words joined by a space or with no separator fall
            ' to Case Else and return Invalid.
            Case ParameterType.HVACAirflow_DividedByCoolingLoad.ToString.ToLower
                Return ParameterType.HVACAirflow_DividedByCoolingLoad
            Case ParameterType.HVACAirflow_DividedByVolume.ToString.ToLower
                Return ParameterType.HVACAirflow_DividedByVolume
            Case ParameterType.HVACArea_DividedByCoolingLoad.ToString.ToLower
                Return ParameterType.HVACArea_DividedByCoolingLoad
            Case ParameterType.HVACArea_DividedByHeatingLoad.ToString.ToLower
                Return ParameterType.HVACArea_DividedByHeatingLoad
            Case ParameterType.HVACCoefficientOfHeatTransfer.ToString.ToLower
                Return ParameterType.HVACCoefficientOfHeatTransfer
            Case ParameterType.HVACCoolingLoad.ToString.ToLower
                Return ParameterType.HVACCoolingLoad
            Case ParameterType.HVACCoolingLoad_DividedByArea.ToString.ToLower
                Return ParameterType.HVACCoolingLoad_DividedByArea
            Case ParameterType.HVACCoolingLoad_DividedByVolume.ToString.ToLower
                Return ParameterType.HVACCoolingLoad_DividedByVolume
            Case ParameterType.HVACCrossSection.ToString.ToLower
                Return ParameterType.HVACCrossSection
            Case ParameterType.HVACDensity.ToString.ToLower
                Return ParameterType.HVACDensity
            Case ParameterType.HVACDuctInsulationThickness.ToString.ToLower
                Return ParameterType.HVACDuctInsulationThickness
            Case ParameterType.HVACDuctLiningThickness.ToString.ToLower
                Return ParameterType.HVACDuctLiningThickness
            Case ParameterType.HVACDuctSize.ToString.ToLower
                Return ParameterType.HVACDuctSize
            Case ParameterType.HVACEnergy.ToString.ToLower
                Return ParameterType.HVACEnergy
            Case ParameterType.HVACFactor.ToString.ToLower
                Return ParameterType.HVACFactor
            Case ParameterType.HVACFriction.ToString.ToLower
                Return ParameterType.HVACFriction
            Case ParameterType.HVACHeatGain.ToString.ToLower
                Return ParameterType.HVACHeatGain
            Case ParameterType.HVACHeatingLoad.ToString.ToLower
                Return ParameterType.HVACHeatingLoad
            Case ParameterType.HVACHeatingLoad_DividedByArea.ToString.ToLower
                Return ParameterType.HVACHeatingLoad_DividedByArea
            Case ParameterType.HVACHeatingLoad_DividedByVolume.ToString.ToLower
                Return ParameterType.HVACHeatingLoad_DividedByVolume
            Case ParameterType.HVACPermeability.ToString.ToLower
                Return ParameterType.HVACPermeability
            Case ParameterType.HVACPower.ToString.ToLower
                Return ParameterType.HVACPower
            Case ParameterType.HVACPowerDensity.ToString.ToLower
                Return ParameterType.HVACPowerDensity
            Case ParameterType.HVACPressure.ToString.ToLower
                Return ParameterType.HVACPressure
            Case ParameterType.HVACRoughness.ToString.ToLower
                Return ParameterType.HVACRoughness
            Case ParameterType.HVACSlope.ToString.ToLower
                Return ParameterType.HVACSlope
            Case ParameterType.HVACSpecificHeat.ToString.ToLower
                Return ParameterType.HVACSpecificHeat
            Case ParameterType.HVACSpecificHeatOfVaporization.ToString.ToLower
                Return ParameterType.HVACSpecificHeatOfVaporization
            Case ParameterType.HVACTemperature.ToString.ToLower
                Return ParameterType.HVACTemperature
            Case ParameterType.HVACTemperatureDifference.ToString.ToLower
                Return ParameterType.HVACTemperatureDifference
            Case ParameterType.HVACThermalMass.ToString.ToLower
                Return ParameterType.HVACThermalMass
            Case ParameterType.HVACThermalResistance.ToString.ToLower
                Return ParameterType.HVACThermalResistance
            Case ParameterType.HVACVelocity.ToString.ToLower
                Return ParameterType.HVACVelocity
            Case ParameterType.HVACViscosity.ToString.ToLower
                Return ParameterType.HVACViscosity
            ' Integer is a Visual Basic keyword, but here it is reached as a member of
            ' ParameterType through the qualified name, so its key is "integer".
            Case ParameterType.Integer.ToString.ToLower
                Return ParameterType.Integer
            ' Typing "invalid" returns the same value as an unrecognised name. A caller that tests
            ' the result against Invalid cannot tell the two cases apart.
            Case ParameterType.Invalid.ToString.ToLower
                Return ParameterType.Invalid
            ' "length" returns only Length. ReinforcementLength, MassPerUnitLength and the other
            ' names that contain "Length" need their full names typed.
            Case ParameterType.Length.ToString.ToLower
                Return ParameterType.Length
            Case ParameterType.LinearForce.ToString.ToLower
                Return ParameterType.LinearForce
            Case ParameterType.LinearForceLengthPerAngle.ToString.ToLower
                Return ParameterType.LinearForceLengthPerAngle
            Case ParameterType.LinearForcePerLength.ToString.ToLower
                Return ParameterType.LinearForcePerLength
            Case ParameterType.LinearForceScale.ToString.ToLower
                Return ParameterType.LinearForceScale
            Case ParameterType.LoadClassification.ToString.ToLower
                Return ParameterType.LoadClassification
            Case ParameterType.Mass.ToString.ToLower
                Return ParameterType.Mass
            Case ParameterType.MassDensity.ToString.ToLower
                Return ParameterType.MassDensity
            Case ParameterType.MassPerUnitArea.ToString.ToLower
                Return ParameterType.MassPerUnitArea
            Case ParameterType.MassPerUnitLength.ToString.ToLower
                Return ParameterType.MassPerUnitLength
            Case ParameterType.Material.ToString.ToLower
                Return ParameterType.Material
            Case ParameterType.Moment.ToString.ToLower
                Return ParameterType.Moment
            Case ParameterType.MomentOfInertia.ToString.ToLower
                Return ParameterType.MomentOfInertia
            ' "number" returns Number and never NumberOfPoles, since the whole input must equal
            ' the key. For the same reason, "numberofpoles" can only match the next case.
            Case ParameterType.Number.ToString.ToLower
                Return ParameterType.Number
            Case ParameterType.NumberOfPoles.ToString.ToLower
                Return ParameterType.NumberOfPoles
            Case ParameterType.Period.ToString.ToLower
                Return ParameterType.Period
            Case ParameterType.PipeInsulationThickness.ToString.ToLower
                Return ParameterType.PipeInsulationThickness
            Case ParameterType.PipeSize.ToString.ToLower
                Return ParameterType.PipeSize
            Case ParameterType.PipingDensity.ToString.ToLower
                Return ParameterType.PipingDensity
            ' The piping members below all start with Piping, except PipeInsulationThickness and
            ' PipeSize above, which start with Pipe. "pipingsize" therefore matches nothing, and
            ' only "pipesize" returns PipeSize.
            Case ParameterType.PipingFlow.ToString.ToLower
                Return ParameterType.PipingFlow
            Case ParameterType.PipingFriction.ToString.ToLower
                Return ParameterType.PipingFriction
            Case ParameterType.PipingPressure.ToString.ToLower
                Return ParameterType.PipingPressure
            Case ParameterType.PipingRoughness.ToString.ToLower
                Return ParameterType.PipingRoughness
            Case ParameterType.PipingSlope.ToString.ToLower
                Return ParameterType.PipingSlope
            Case ParameterType.PipingTemperature.ToString.ToLower
                Return ParameterType.PipingTemperature
            Case ParameterType.PipingVelocity.ToString.ToLower
                Return ParameterType.PipingVelocity
            Case ParameterType.PipingViscosity.ToString.ToLower
                Return ParameterType.PipingViscosity
            Case ParameterType.PipingVolume.ToString.ToLower
                Return ParameterType.PipingVolume
            Case ParameterType.Pulsation.ToString.ToLower
                Return ParameterType.Pulsation
            Case ParameterType.ReinforcementArea.ToString.ToLower
                Return ParameterType.ReinforcementArea
            Case ParameterType.ReinforcementAreaPerUnitLength.ToString.ToLower
                Return ParameterType.ReinforcementAreaPerUnitLength
            Case ParameterType.ReinforcementCover.ToString.ToLower
                Return ParameterType.ReinforcementCover
            Case ParameterType.ReinforcementLength.ToString.ToLower
                Return ParameterType.ReinforcementLength
            Case ParameterType.ReinforcementSpacing.ToString.ToLower
                Return ParameterType.ReinforcementSpacing
            Case ParameterType.ReinforcementVolume.ToString.ToLower
                Return ParameterType.ReinforcementVolume
            Case ParameterType.Rotation.ToString.ToLower
                Return ParameterType.Rotation
            Case ParameterType.SectionArea.ToString.ToLower
                Return ParameterType.SectionArea
            Case ParameterType.SectionDimension.ToString.ToLower
                Return ParameterType.SectionDimension
            Case ParameterType.SectionModulus.ToString.ToLower
                Return ParameterType.SectionModulus
            Case ParameterType.SectionProperty.ToString.ToLower
                Return ParameterType.SectionProperty
            ' "slope" returns the general Slope member. HVACSlope and PipingSlope are reached only
            ' when their domain prefix is typed as well.
            Case ParameterType.Slope.ToString.ToLower
                Return ParameterType.Slope
            Case ParameterType.Stationing.ToString.ToLower
                Return ParameterType.Stationing
            Case ParameterType.StructuralFrequency.ToString.ToLower
                Return ParameterType.StructuralFrequency
            Case ParameterType.StructuralVelocity.ToString.ToLower
                Return ParameterType.StructuralVelocity
            Case ParameterType.SurfaceArea.ToString.ToLower
                Return ParameterType.SurfaceArea
            ' "text" returns Text. Typed names are compared as given, with no plural or alias
            ' forms, so "texts" or "string" fall to Case Else.
            Case ParameterType.Text.ToString.ToLower
                Return ParameterType.Text
            Case ParameterType.ThermalExpansion.ToString.ToLower
                Return ParameterType.ThermalExpansion
            Case ParameterType.UnitWeight.ToString.ToLower
                Return ParameterType.UnitWeight
            ' URL is written in capitals in the enum, but its key becomes "url" after ToLower, so
            ' "URL", "Url" and "url" all match here.
            Case ParameterType.URL.ToString.ToLower
                Return ParameterType.URL
            Case ParameterType.Volume.ToString.ToLower
                Return ParameterType.Volume
            Case ParameterType.WarpingConstant.ToString.ToLower
                Return ParameterType.WarpingConstant
            Case ParameterType.Weight.ToString.ToLower
                Return ParameterType.Weight
            Case ParameterType.WeightPerUnitLength.ToString.ToLower
                Return ParameterType.WeightPerUnitLength
            Case ParameterType.WireSize.ToString.ToLower
                Return ParameterType.WireSize
            ' The key is "yesno", so both "YesNo" and "yesno" match. Forms such as "Yes/No" or
            ' "yes no" keep their punctuation or space and fall to Case Else.
            Case ParameterType.YesNo.ToString.ToLower
                Return ParameterType.YesNo
            ' Reached by an empty string, by text with extra spaces or punctuation, and by the
            ' name of any ParameterType member that has no Case above. Such a member can only be
            ' returned after a matching Case is added. Returning Invalid instead of throwing
            ' leaves each caller to check the result before using it.
            Case Else
                Return ParameterType.Invalid

        End Select


    End Function

#End Region

End Class
