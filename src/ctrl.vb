''' <summary>
''' Names a control by a pointer string and a types value, with an optional default string. Equality
''' operators compare controls with each other, with a pointer string, or with a type. Each &lt;&gt;
''' operator returns the negation of its matching =, so a Nothing control is unequal to any string
''' or type.
''' </summary>
Public Class ctrl
    Public name As String
    Public type As types
    Public pointer As String
    Public defstr As String

    Public Sub New(ByVal strname As String, ByVal strpointer As String, ByVal inttype As types, Optional ByVal defst As String = "")
        type = inttype
        name = strname
        pointer = strpointer
        defstr = defst
    End Sub

    ''' <summary>
    ''' Copies only the type and pointer from ctrl1 under the new name; ctrl1's defstr is not
    ''' carried over, and defst is used instead.
    ''' </summary>
    Public Sub New(ByVal strname As String, ByVal ctrl1 As ctrl, Optional ByVal defst As String = "")
        type = ctrl1.type
        name = strname
        pointer = ctrl1.pointer
        defstr = defst
    End Sub

    ''' <summary>
    ''' Two Nothing values compare equal; exactly one Nothing compares unequal. Two controls are
    ''' equal when their pointer and type are.
    ''' </summary>
    Public Shared Operator =(ByVal ctrl1 As ctrl, ByVal ctrl2 As ctrl) As Boolean
        Dim ctrl1null, ctrl2null As Boolean
        ctrl1null = False
        ctrl2null = False
        If ctrl1 Is Nothing Then ctrl1null = True
        If ctrl2 Is Nothing Then ctrl2null = True
        If ctrl2null = True Then
            If ctrl1null = True Then
                Return True
            End If
        End If
        If ctrl1null = True Or ctrl2null = True Then Return False
        ' Name and defstr take no part in equality, so two differently named controls with the
        ' same pointer and type compare equal.
        Return ctrl1.pointer = ctrl2.pointer AndAlso ctrl1.type = ctrl2.type
    End Operator

    Public Shared Operator =(ByVal ctrl1 As ctrl, ByVal str As String) As Boolean
        If ctrl1 IsNot Nothing Then
            ' Only the pointer is compared; the type is ignored.
            If str = ctrl1.pointer Then Return True
        End If
        Return False
    End Operator

    Public Shared Operator <>(ByVal ctrl1 As ctrl, ByVal str As String) As Boolean
        If ctrl1 = str Then Return False
        Return True
    End Operator

    Public Shared Operator =(ByVal ctrl1 As ctrl, ByVal type As types) As Boolean
        If ctrl1 IsNot Nothing Then
            ' Only the type is compared, so every control of that type matches, whatever its
            ' pointer.
            If type = ctrl1.type Then Return True
        End If
        Return False
    End Operator

    Public Shared Operator <>(ByVal ctrl1 As ctrl, ByVal type As types) As Boolean
        If ctrl1 = type Then Return False
        Return True
    End Operator

    Public Shared Operator <>(ByVal ctrl1 As ctrl, ByVal ctrl2 As ctrl) As Boolean
        If ctrl1 = ctrl2 Then Return False
        Return True
    End Operator
End Class
