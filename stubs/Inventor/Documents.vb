' A stand-in for Inventor's API and program, not the real one. This file: documents, part
' features and their faces, read from the stand-in's plain-text part files.
Imports System.Globalization

Public Enum HealthStatusEnum
    kUpToDateHealth = 11778
    kNoHealth = 11784
End Enum

Public Class Document
End Class

' A part file holds one feature a line, its fields split by blanks: name, health status (a
' number), suppressed (True or False) and the number of dimensions. A line may go on with the
' feature's first face: "plane UMIN VMIN UMAX VMAX UX UY UZ VX VY VZ", a plane spanned by the two
' directions, or "cylinder UMIN VMIN UMAX VMAX", a cylinder about Z where u is the angle.
Public Class PartDocument
    Inherits Document

    Public ReadOnly Property ComponentDefinition As New PartComponentDefinition

    Public Sub New(ByVal FileName As String)
        For Each line In IO.File.ReadAllLines(FileName)
            Dim fields() = line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If fields.Length = 0 Then Continue For
            Dim feature As New PartFeature With {.Name = fields(0),
                .HealthStatus = CType(Integer.Parse(fields(1)), HealthStatusEnum),
                .Suppressed = Boolean.Parse(fields(2)), .FeatureDimensions = New FeatureDimensions(Integer.Parse(fields(3)))}
            If fields.Length > 4 Then
                Dim numbers() = fields.Skip(5).Select(Function(x) Double.Parse(x, CultureInfo.InvariantCulture)).ToArray()
                feature.Faces.List.Add(New Face(fields(4), numbers))
            End If
            ComponentDefinition.Features.Add(feature)
        Next
    End Sub
End Class

Public Class PartComponentDefinition
    Public ReadOnly Property Features As New List(Of PartFeature)
End Class

Public Class PartFeature
    Public Property Name As String
    Public Property HealthStatus As HealthStatusEnum
    Public Property Suppressed As Boolean
    Public Property FeatureDimensions As FeatureDimensions
    Public ReadOnly Property Faces As New Faces
End Class

Public Class FeatureDimensions
    Public ReadOnly Property Count As Integer

    Public Sub New(ByVal Count As Integer)
        Me.Count = Count
    End Sub
End Class

' The faces of a feature, in a 1-based list.
Public Class Faces
    Friend ReadOnly List As New List(Of Face)

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Face
        Get
            Return List(Index - 1)
        End Get
    End Property
End Class

Public Class Face
    Public ReadOnly Property Evaluator As SurfaceEvaluator

    Friend Sub New(ByVal kind As String, ByVal numbers() As Double)
        Dim range As New Box2d With {.MinPoint = New Point2d With {.X = numbers(0), .Y = numbers(1)},
                                     .MaxPoint = New Point2d With {.X = numbers(2), .Y = numbers(3)}}
        Select Case kind
            Case "plane"
                Evaluator = New SurfaceEvaluator(range, numbers.Skip(4).Take(3).ToArray(), numbers.Skip(7).Take(3).ToArray())
            Case "cylinder"
                Evaluator = New SurfaceEvaluator(range, Nothing, Nothing)
            Case Else
                Throw New ArgumentException("Unknown face: " & kind)
        End Select
    End Sub
End Class

' Evaluates a face's surface: a plane by its two directions, or a cylinder about Z where they are
' Nothing.
Public Class SurfaceEvaluator
    Private ReadOnly m_uDirection() As Double
    Private ReadOnly m_vDirection() As Double

    Public ReadOnly Property ParamRangeRect As Box2d

    Friend Sub New(ByVal range As Box2d, ByVal uDirection() As Double, ByVal vDirection() As Double)
        ParamRangeRect = range
        m_uDirection = uDirection
        m_vDirection = vDirection
    End Sub

    ' Writes the unit normal (x, y, z) at each (u, v) pair of Params into Normals.
    Public Sub GetNormal(ByRef Params() As Double, ByRef Normals() As Double)
        For i = 0 To Params.Length \ 2 - 1
            Dim normal() As Double
            If m_uDirection Is Nothing Then
                normal = {Math.Cos(Params(2 * i)), Math.Sin(Params(2 * i)), 0}
            Else
                Dim a = m_uDirection, b = m_vDirection
                normal = {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
            End If
            Dim length = Math.Sqrt(normal.Sum(Function(x) x * x))
            For k = 0 To 2
                Normals(3 * i + k) = normal(k) / length
            Next
        Next
    End Sub
End Class

Public Class Box2d
    Public Property MinPoint As Point2d
    Public Property MaxPoint As Point2d
End Class

Public Class Point2d
    Public Property X As Double
    Public Property Y As Double
End Class
