Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a parameter group name given as text to a Revit BuiltInParameterGroup value, ignoring
    ''' letter case. Four names are checked first against fixed spellings and mapped directly. Any
    ''' other name is turned into an enum-style identifier by prefixing "PG_" and upper-casing it.
    ''' That identifier is then compared, one by one, with the upper-cased names of a fixed list of
    ''' enum members, and the first equal name wins. A name that matches nothing comes back as
    ''' BuiltInParameterGroup.INVALID rather than raising an error, and the method keeps no state
    ''' between calls.
    ''' </summary>
    Private Function ReturnParameterGroupFromName(ByVal TempParamGroupName As String) As BuiltInParameterGroup

        ' The input is lowered before each comparison, so "Dimensions" and "DIMENSIONS" both land
        ' here. A Nothing argument throws a NullReferenceException at this first ToLower call,
        ' before any branch is chosen.
        If TempParamGroupName.ToLower = "dimensions" Then
            ' The list below has no entry that "PG_DIMENSIONS" could equal, so "dimensions" is
            ' sent straight to PG_GEOMETRY; the name "geometry" reaches the same value later
            ' through the prefix route.
            Return BuiltInParameterGroup.PG_GEOMETRY

        ElseIf TempParamGroupName.ToLower = "electrical" Then
            ' Because these special cases run before the prefix route, "electrical" gives
            ' PG_AELECTRICAL here. Building "PG_ELECTRICAL" from it and matching in the chain
            ' below would instead have given PG_ELECTRICAL, so moving these branches after the
            ' chain would change what this input returns.
            Return BuiltInParameterGroup.PG_AELECTRICAL

        ElseIf TempParamGroupName.ToLower = "electrical_engineering" Then
            ' This is the special name that leads to PG_ELECTRICAL, since plain "electrical" is
            ' taken by the branch above. It needs the underscore: "electrical engineering" with a
            ' space falls through to the prefix route, becomes "PG_ELECTRICAL ENGINEERING" and
            ' ends as INVALID.
            Return BuiltInParameterGroup.PG_ELECTRICAL

        ElseIf TempParamGroupName.ToUpper = "OTHER" Then
            ' Upper-casing here instead of lower-casing gives the same case-insensitive test, so
            ' "Other", "other" and "OTHER" all return INVALID directly. That is the same value an
            ' unmatched name gets at the end, so a caller cannot tell the two cases apart from the
            ' result alone.
            Return BuiltInParameterGroup.INVALID '-1

        Else
            ' Builds the enum identifier form of the name. Worked example: "Identity_Data" becomes
            ' "PG_IDENTITY_DATA", which equals the upper-cased name of PG_IDENTITY_DATA, so that
            ' member is returned. No trimming is done, so " Identity_Data" becomes "PG_
            ' IDENTITY_DATA" and matches nothing. A name already given with its prefix, such as
            ' "PG_Text", becomes "PG_PG_TEXT" and also ends as INVALID.
            Dim TempString As String = "PG_" & TempParamGroupName.ToUpper
            ' Each branch converts one enum member's name to upper case and compares the whole
            ' string with TempString, so apart from case the match must be exact. The chain is
            ' tried top to bottom and stops at the first hit. A group left out of the chain
            ' returns INVALID even when the enum defines it, so supporting another group means
            ' adding another ElseIf and Return pair before the final Else.
            If TempString = BuiltInParameterGroup.PG_ADSK_MODEL_PROPERTIES.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ADSK_MODEL_PROPERTIES
            ElseIf TempString = BuiltInParameterGroup.PG_AELECTRICAL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_AELECTRICAL
            ElseIf TempString = BuiltInParameterGroup.PG_ANALYSIS_RESULTS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ANALYSIS_RESULTS
            ElseIf TempString = BuiltInParameterGroup.PG_ANALYTICAL_ALIGNMENT.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ANALYTICAL_ALIGNMENT
            ElseIf TempString = BuiltInParameterGroup.PG_ANALYTICAL_MODEL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ANALYTICAL_MODEL
            ElseIf TempString = BuiltInParameterGroup.PG_ANALYTICAL_PROPERTIES.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ANALYTICAL_PROPERTIES
            ElseIf TempString = BuiltInParameterGroup.PG_AREA.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_AREA
            ElseIf TempString = BuiltInParameterGroup.PG_CONCEPTUAL_ENERGY_DATA.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_CONCEPTUAL_ENERGY_DATA
            ElseIf TempString = BuiltInParameterGroup.PG_CONCEPTUAL_ENERGY_DATA_BUILDING_SERVICES.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_CONCEPTUAL_ENERGY_DATA_BUILDING_SERVICES
            ElseIf TempString = BuiltInParameterGroup.PG_CONSTRAINTS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_CONSTRAINTS
            ElseIf TempString = BuiltInParameterGroup.PG_CONSTRUCTION.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_CONSTRUCTION
            ElseIf TempString = BuiltInParameterGroup.PG_CONTINUOUSRAIL_BEGIN_BOTTOM_EXTENSION.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_CONTINUOUSRAIL_BEGIN_BOTTOM_EXTENSION
            ElseIf TempString = BuiltInParameterGroup.PG_CONTINUOUSRAIL_END_TOP_EXTENSION.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_CONTINUOUSRAIL_END_TOP_EXTENSION
            ElseIf TempString = BuiltInParameterGroup.PG_DATA.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_DATA
            ElseIf TempString = BuiltInParameterGroup.PG_DISPLAY.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_DISPLAY
            ElseIf TempString = BuiltInParameterGroup.PG_ELECTRICAL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ELECTRICAL
            ElseIf TempString = BuiltInParameterGroup.PG_ELECTRICAL_CIRCUITING.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ELECTRICAL_CIRCUITING
            ElseIf TempString = BuiltInParameterGroup.PG_ELECTRICAL_LIGHTING.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ELECTRICAL_LIGHTING
            ElseIf TempString = BuiltInParameterGroup.PG_ELECTRICAL_LOADS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ELECTRICAL_LOADS
            ElseIf TempString = BuiltInParameterGroup.PG_ENERGY_ANALYSIS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ENERGY_ANALYSIS
            ElseIf TempString = BuiltInParameterGroup.PG_ENERGY_ANALYSIS_CONCEPTUAL_MODEL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ENERGY_ANALYSIS_CONCEPTUAL_MODEL
            ElseIf TempString = BuiltInParameterGroup.PG_ENERGY_ANALYSIS_DETAILED_AND_CONCEPTUAL_MODELS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ENERGY_ANALYSIS_DETAILED_AND_CONCEPTUAL_MODELS
            ElseIf TempString = BuiltInParameterGroup.PG_ENERGY_ANALYSIS_DETAILED_MODEL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ENERGY_ANALYSIS_DETAILED_MODEL
            ElseIf TempString = BuiltInParameterGroup.PG_FIRE_PROTECTION.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_FIRE_PROTECTION
            ElseIf TempString = BuiltInParameterGroup.PG_FITTING.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_FITTING
            ElseIf TempString = BuiltInParameterGroup.PG_FLEXIBLE.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_FLEXIBLE
            ElseIf TempString = BuiltInParameterGroup.PG_GENERAL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_GENERAL
            ElseIf TempString = BuiltInParameterGroup.PG_GEOMETRY.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_GEOMETRY
            ElseIf TempString = BuiltInParameterGroup.PG_GRAPHICS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_GRAPHICS
            ElseIf TempString = BuiltInParameterGroup.PG_GREEN_BUILDING.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_GREEN_BUILDING
            ElseIf TempString = BuiltInParameterGroup.PG_IDENTITY_DATA.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_IDENTITY_DATA
            ElseIf TempString = BuiltInParameterGroup.PG_IFC.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_IFC
            ElseIf TempString = BuiltInParameterGroup.PG_INSULATION.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_INSULATION
            ElseIf TempString = BuiltInParameterGroup.PG_LENGTH.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_LENGTH
            ElseIf TempString = BuiltInParameterGroup.PG_LIGHT_PHOTOMETRICS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_LIGHT_PHOTOMETRICS
            ElseIf TempString = BuiltInParameterGroup.PG_LINING.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_LINING
            ElseIf TempString = BuiltInParameterGroup.PG_MATERIALS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_MATERIALS
            ElseIf TempString = BuiltInParameterGroup.PG_MECHANICAL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_MECHANICAL
            ElseIf TempString = BuiltInParameterGroup.PG_MECHANICAL_AIRFLOW.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_MECHANICAL_AIRFLOW
            ElseIf TempString = BuiltInParameterGroup.PG_MECHANICAL_LOADS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_MECHANICAL_LOADS
            ElseIf TempString = BuiltInParameterGroup.PG_NODES.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_NODES
            ElseIf TempString = CType(-5000142, BuiltInParameterGroup).ToString.ToUpper Then
                ' Returns the same cast value that was tested just above, so the result is
                ' whatever the enum holds at that integer.
                Return CType(-5000142, BuiltInParameterGroup)
            ElseIf TempString = BuiltInParameterGroup.PG_OVERALL_LEGEND.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_OVERALL_LEGEND
            ElseIf TempString = BuiltInParameterGroup.PG_PATTERN.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_PATTERN
            ElseIf TempString = BuiltInParameterGroup.PG_PATTERN_APPLICATION.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_PATTERN_APPLICATION
            ElseIf TempString = BuiltInParameterGroup.PG_PHASING.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_PHASING
            ElseIf TempString = BuiltInParameterGroup.PG_PLUMBING.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_PLUMBING
            ElseIf TempString = BuiltInParameterGroup.PG_PROFILE.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_PROFILE
            ElseIf TempString = BuiltInParameterGroup.PG_PROFILE_1.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_PROFILE_1
            ElseIf TempString = BuiltInParameterGroup.PG_PROFILE_2.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_PROFILE_2
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_HANDRAILS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_HANDRAILS
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_SEGMENT_PATTERN.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_SEGMENT_PATTERN
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_TOP_RAIL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_FAMILY_TOP_RAIL
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_SECONDARY_FAMILY_HANDRAILS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SECONDARY_FAMILY_HANDRAILS
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_PATTERN_REMAINDER.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_PATTERN_REMAINDER
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_PATTERN_REPEAT.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_PATTERN_REPEAT
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_POSTS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_POSTS
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_U_GRID.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_U_GRID
            ElseIf TempString = BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_V_GRID.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_RAILING_SYSTEM_SEGMENT_V_GRID
            ElseIf TempString = BuiltInParameterGroup.PG_REBAR_ARRAY.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_REBAR_ARRAY
            ElseIf TempString = BuiltInParameterGroup.PG_REBAR_SYSTEM_LAYERS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_REBAR_SYSTEM_LAYERS
            ElseIf TempString = BuiltInParameterGroup.PG_ROTATION_ABOUT.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_ROTATION_ABOUT
            ElseIf TempString = BuiltInParameterGroup.PG_SEGMENTS_FITTINGS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_SEGMENTS_FITTINGS
            ElseIf TempString = BuiltInParameterGroup.PG_SLAB_SHAPE_EDIT.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_SLAB_SHAPE_EDIT
            ElseIf TempString = BuiltInParameterGroup.PG_SPLIT_PROFILE_DIMENSIONS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_SPLIT_PROFILE_DIMENSIONS
            ElseIf TempString = BuiltInParameterGroup.PG_STAIR_RISERS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STAIR_RISERS
            ElseIf TempString = BuiltInParameterGroup.PG_STAIR_STRINGERS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STAIR_STRINGERS
            ElseIf TempString = BuiltInParameterGroup.PG_STAIR_TREADS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STAIR_TREADS
            ElseIf TempString = BuiltInParameterGroup.PG_STAIRS_CALCULATOR_RULES.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STAIRS_CALCULATOR_RULES
            ElseIf TempString = BuiltInParameterGroup.PG_STAIRS_OPEN_END_CONNECTION.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STAIRS_OPEN_END_CONNECTION
            ElseIf TempString = BuiltInParameterGroup.PG_STAIRS_SUPPORTS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STAIRS_SUPPORTS
            ElseIf TempString = BuiltInParameterGroup.PG_STAIRS_TREADS_RISERS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STAIRS_TREADS_RISERS
            ElseIf TempString = BuiltInParameterGroup.PG_STAIRS_WINDERS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STAIRS_WINDERS
            ElseIf TempString = BuiltInParameterGroup.PG_STRUCTURAL.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STRUCTURAL
            ElseIf TempString = BuiltInParameterGroup.PG_STRUCTURAL_ANALYSIS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_STRUCTURAL_ANALYSIS
            ElseIf TempString = BuiltInParameterGroup.PG_SUPPORT.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_SUPPORT
            ElseIf TempString = BuiltInParameterGroup.PG_SYSTEMTYPE_RISEDROP.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_SYSTEMTYPE_RISEDROP
            ElseIf TempString = BuiltInParameterGroup.PG_TERMINTATION.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_TERMINTATION
            ElseIf TempString = BuiltInParameterGroup.PG_TEXT.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_TEXT
            ElseIf TempString = BuiltInParameterGroup.PG_TITLE.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_TITLE
            ElseIf TempString = BuiltInParameterGroup.PG_TRANSLATION_IN.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_TRANSLATION_IN
            ElseIf TempString = BuiltInParameterGroup.PG_TRUSS_FAMILY_BOTTOM_CHORD.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_TRUSS_FAMILY_BOTTOM_CHORD
            ElseIf TempString = BuiltInParameterGroup.PG_TRUSS_FAMILY_DIAG_WEB.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_TRUSS_FAMILY_DIAG_WEB
            ElseIf TempString = BuiltInParameterGroup.PG_TRUSS_FAMILY_TOP_CHORD.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_TRUSS_FAMILY_TOP_CHORD
            ElseIf TempString = BuiltInParameterGroup.PG_TRUSS_FAMILY_VERT_WEB.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_TRUSS_FAMILY_VERT_WEB
            ElseIf TempString = BuiltInParameterGroup.PG_VIEW_CAMERA.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_VIEW_CAMERA
            ElseIf TempString = BuiltInParameterGroup.PG_VIEW_EXTENTS.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_VIEW_EXTENTS
            ElseIf TempString = BuiltInParameterGroup.PG_VISIBILITY.ToString.ToUpper Then
                Return BuiltInParameterGroup.PG_VISIBILITY

            Else
                ' Every name that gets past the four special cases and equals none of the listed
                ' names lands here. For example, "Notes" becomes "PG_NOTES", which is not in the
                ' chain, so INVALID is returned. Unmatched text therefore produces a return value
                ' rather than an exception; only a Nothing argument fails, and it does so earlier.
                Return BuiltInParameterGroup.INVALID '-1
            End If
        End If
    End Function

End Class
