' Wraps one Integer in a serializable object so it can be passed, compared and printed as an
' object, and builds it from text with Integer.Parse. Values come in through the two constructors
' or valueOf and are read back through IntegerV or intValue. equals and compareTo accept only
' another WrpInteger and throw a WorkFrameException for anything else, including Nothing. Three
' small internal interfaces each declare one member.
Option Explicit On 

<Serializable()> _
Public NotInheritable Class WrpInteger
#Region "CLASS CONSTANTS"
    ''----------------------------
    '' CONSTANTS
    ''----------------------------
    <NonSerialized()> _
    Public Const MAX_VALUE As Integer = 2147483647
    <NonSerialized()> _
    Public Const MIN_VALUE As Integer = -2147483648
#End Region 'CONSTANTS


#Region "CLASS INSTANCE VARIABLES"
    ''--------------------------------------
    '' INSTANCE VARIABLES
    ''--------------------------------------
    Public IntegerV As Integer
#End Region 'CLASS INSTANCE VARIABLES


#Region "CONSTRUCTORS"
    ''--------------------------------------
    '' CONSTRUCTORS
    ''--------------------------------------
    Public Sub New(ByVal pm_Integer As Integer)
        IntegerV = pm_Integer
    End Sub

    Public Sub New(ByVal pm_String As String)
        ' Integer.Parse throws on text that is not a whole number in the MIN_VALUE to MAX_VALUE
        ' range; for example, "2147483648" raises an OverflowException.
        IntegerV = Integer.Parse(pm_String)
    End Sub
#End Region 'CONSTRUCTORS


#Region "INSTANCE VARIABLE METHODS"
    ''---------------------------------------------
    '' INSTANCE VARIABLE METHODS
    ''---------------------------------------------
    Public Function intValue() As Integer
        Return IntegerV
    End Function

    ''' <summary>
    ''' Compares the wrapped values, not the references. An argument that is not a WrpInteger throws
    ''' instead of returning False.
    ''' </summary>
    Public Function equals(ByVal pm_Object As Object) As Boolean
        Dim wL_Integer As Integer

        If TypeOf pm_Object Is WrpInteger Then
            wL_Integer = CType(pm_Object, WrpInteger).intValue()
            Return (IntegerV = wL_Integer)

        Else
            Throw New WorkFrameException("｢WrpInteger にキャストできません (equals)｣")

        End If
    End Function

    ''' <summary>
    ''' Returns only -1, 0 or 1; for example, 3 compared with 7 gives -1. Comparing directly instead
    ''' of subtracting cannot overflow, which MIN_VALUE minus 1 would.
    ''' </summary>
    Public Function compareTo(ByVal pm_Object As Object) As Integer
        Dim wL_Integer As Integer

        If TypeOf pm_Object Is WrpInteger Then
            wL_Integer = CType(pm_Object, WrpInteger).intValue
            If IntegerV = wL_Integer Then
                Return 0
            ElseIf IntegerV < wL_Integer Then
                Return -1
            Else
                Return 1
            End If

        Else
            Throw New WorkFrameException("｢WrpInteger にキャストできません (compareTo)｣")

        End If
    End Function
#End Region 'INSTANCE VARIABLE METHODS


#Region "STATIC METHODS"
    ''--------------------------------------
    '' STATIC METHODS
    ''--------------------------------------
    Public Shared Function getInteger(ByVal pm_String As String) As Integer
        Return Integer.Parse(pm_String)
    End Function

    Public Function toString() As String
        Return IntegerV.ToString
    End Function

    Public Shared Function toString(ByVal pm_Integer As Integer) As String
        Return pm_Integer.ToString
    End Function

    ''' <summary>
    ''' Parses the same way as the String constructor, so it throws on the same bad input.
    ''' </summary>
    Public Shared Function valueOf(ByVal pm_String As String) As WrpInteger
        Return New WrpInteger(Integer.Parse(pm_String))
    End Function
#End Region 'STATIC METHODS

End Class

Friend Interface AbbreviationInterface
    Function Abbreviation() As String
End Interface

Friend Interface AppendObjectToQInterface
    Sub AppendObjectToQ(ByVal pm_Object As Object)
End Interface

Friend Interface PrfxCodeInterface
    Function PrfxCode() As Integer
End Interface
