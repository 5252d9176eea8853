Imports Inventor
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Module Macros
    Sub Sample(ByVal ThisApplication As Inventor.Application)
        ' The typed assignment fails when the active document is not a part, so Err.Number is
        ' checked right after it.
        On Error Resume Next
        Dim oPartDoc As PartDocument = ThisApplication.ActiveDocument
        If Err.Number <> 0 Then
            MsgBox("A part document must be active.")
            Exit Sub
        End If
        ' Restore normal error handling so later failures raise instead of being silently skipped.
        On Error GoTo 0

        ' ¸ENTER SAMPLE MACRO CODE BELOW¸

        Dim oPartFeature As PartFeature
        Dim oSampleFeature As PartFeature = Nothing
        'Find the feature "Sample".
        For Each oPartFeature In oPartDoc.ComponentDefinition.Features
            If oPartFeature.Name = "Sample" Then
                oSampleFeature = oPartFeature
                ' Only the first feature named "Sample" is used.
                Exit For
            End If
        Next
        If Not oSampleFeature Is Nothing Then
            'Check the health status of oSampleFeature to see if it is  
            'healthy or up to date.
            If Not (oSampleFeature.HealthStatus = HealthStatusEnum.kNoHealth) And _
              Not (oSampleFeature.HealthStatus = HealthStatusEnum.kUpToDateHealth) Then
                MsgBox("Feature is not up to date.")
                Exit Sub
            End If
            'Get info about sample feature.
            Dim suppressed As Boolean
            Dim DimensionCount As Long
            ' GetFeatureInfo returns both values through its ByRef arguments.
            GetFeatureInfo(oSampleFeature, suppressed, DimensionCount)
            Dim suppressedStr As String
            If suppressed Then
                suppressedStr = " is "
            Else
                suppressedStr = " is not "
            End If
            MsgBox("The feature ""Sample""" & _
              suppressedStr & "suppressed and has " & _
              DimensionCount & " dimensions.")

            'Look at the first face on the sample feature to see if it is planar.
            If Not suppressed Then
                ' Faces is 1-based, so this is the first face.
                Dim oFace As Face = oSampleFeature.Faces(1)
                Dim oMinPoint As Point2d = oFace.Evaluator.ParamRangeRect.MinPoint
                Dim oMaxPoint As Point2d = oFace.Evaluator.ParamRangeRect.MaxPoint
                Dim parameter(1) As Double
                ' Take the centre of the parameter range; min (0,0) and max (2,4) give (1,2).
                parameter(0) = (oMinPoint.X + oMaxPoint.X) / 2
                parameter(1) = (oMinPoint.Y + oMaxPoint.Y) / 2
                Dim oNormal(2) As Double
                'Get the normal at the center on the first face of sample feature
                oFace.Evaluator.GetNormal(parameter, oNormal)
                MsgBox("The face normal is " & oNormal(0) & ", " & _
                  oNormal(1) & ", " & oNormal(2))
            End If
        Else
            MsgBox("The feature ""Sample"" does not exist.")
        End If
    End Sub

    ''' <summary>
    ''' Results go back through the ByRef parameters rather than a return value.
    ''' </summary>
    Private Sub GetFeatureInfo(ByVal Feature As PartFeature, _
       ByRef Suppressed As Boolean, ByRef DimCount As Long)
        Suppressed = Feature.Suppressed
        DimCount = Feature.FeatureDimensions.Count
    End Sub
End Module
