Imports System
''' <summary>
''' Holds one subtitle; ReadPACFile fills Number, Text, Comment, TimeIn, TimeOut, Row, VAlign,
''' HAlign and Outline.
''' </summary>
<Serializable()> _
Public Class clsSubtitleTemplate
    Public Number As Integer
    Public Text As String
    Public Comment As String
    Public TimeIn As String
    Public TimeOut As String
    Public FramesIn As Integer
    Public FramesOut As Integer
    Public HAlign As Integer
    Public VAlign As Integer
    Public ZDepth As Single
    Public Row As Integer
    Public Outline As Integer
    Public AllItalics As Boolean
    Public Reserved As String
    Public pngFileName As String
    Public xPos As Integer
    Public yPos As Integer
    Public Cookie As UInteger
    Public Added As Boolean
    Public Removed As Boolean
    Public Shown As Boolean
    ''' <summary>
    ''' Defaults to eleven zero characters; VBFixedString fixes its length only for VB file I/O and
    ''' marshaling.
    ''' </summary>
    <VBFixedString(MAX_LINES)> Public ForcedAlign As String = "00000000000"
End Class
