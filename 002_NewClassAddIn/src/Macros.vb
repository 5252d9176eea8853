' Reports on the part feature named "Sample" in the active Inventor document through message
' boxes. Sample finds the feature by name and stops if its health is anything other than none or
' up to date. It then has GetFeatureInfo fill in the suppression state and dimension count through
' ByRef arguments. When the feature is not suppressed, it also reports the normal of its first
' face, taken at the centre of that face's parameter range.
Option Strict Off
Imports Inventor
Module Macros

	Public Sub Sample(ByVal ThisApplication As Inventor.Application)
		On Error Resume Next
		Dim oPartDoc As PartDocument
		' If the active document is not a part, this assignment raises an error, which the check
		' below turns into a message and an exit.
		oPartDoc = ThisApplication.ActiveDocument
		If Err.Number <> 0 Then
			MsgBox("A part document must be active.")
			Exit Sub
		End If
		On Error GoTo 0
		
		Dim oPartFeature As PartFeature
		Dim oSampleFeature As PartFeature = Nothing
		For Each oPartFeature In oPartDoc.ComponentDefinition.Features
			If (oPartFeature.Name = "Sample") Then
				oSampleFeature = oPartFeature
				Exit For
			End If
		Next
		If Not oSampleFeature Is Nothing Then
			If ((oSampleFeature.HealthStatus <> HealthStatusEnum.kNoHealth) And (oSampleFeature.HealthStatus <> HealthStatusEnum.kUpToDateHealth)) Then
				MsgBox("Feature is not up to date.")
				Exit Sub
			End If
			
			Dim bSuppressed As Boolean
			Dim suppressedStr As String
			Dim lDimCount As Long
			Dim pt2dMin As Point2d
			Dim pt2dMax As Point2d
			Dim vecNormal() As Double
			Dim dParam() As Double
			Dim oFace As Face
			
			GetFeatureInfo(oSampleFeature, bSuppressed, lDimCount)
			
			If bSuppressed Then
				suppressedStr = " is "
			Else
				suppressedStr = " is not "
			End If
			MsgBox("The feature ""Sample""" & suppressedStr & "suppressed and has " & lDimCount & " dimensions.")
			
			If Not bSuppressed Then
				oFace = oSampleFeature.Faces(1)
				pt2dMin = oFace.Evaluator.ParamRangeRect.MinPoint
				pt2dMax = oFace.Evaluator.ParamRangeRect.MaxPoint
				
				ReDim dParam(1)
				' Midpoint of the range, e.g. u from 0 to 2 and v from 0 to 4 gives (1, 2).
				dParam(0) = (pt2dMin.X + pt2dMax.X) / 2
				dParam(1) = (pt2dMin.Y + pt2dMax.Y) / 2
				
				ReDim vecNormal(2)
				' The arrays are flat: two parameters for one point in, three normal components
				' out.
				oFace.Evaluator.GetNormal(dParam, vecNormal)
				
				MsgBox("The face normal is " & vecNormal(0) & ", " & vecNormal(1) & ", " & vecNormal(2))
			End If
		Else
			MsgBox("The feature ""Sample"" does not exist.")
		End If
	End Sub
	
	Private Sub GetFeatureInfo(ByVal Feature As PartFeature, ByRef Suppressed As Boolean, ByRef DimCount As Long)
		Suppressed = Feature.Suppressed
		DimCount = Feature.FeatureDimensions.Count
	End Sub
	
End Module
