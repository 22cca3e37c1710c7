' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_Reflection: constants of a type as a string collection.
Imports System.Collections.Specialized
Imports System.Reflection

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Reflection
        ''' <summary>The values (or the names when Values is False) of the public String constants of ObjType, upper-cased when ToUpper.</summary>
        Public Shared Function GetConstantValueStringCollection(ObjType As Type, Values As Boolean, Optional ToUpper As Boolean = False) As StringCollection
            Dim result As New StringCollection()
            For Each f In ObjType.GetFields(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.FlattenHierarchy)
                If f.IsLiteral AndAlso f.FieldType Is GetType(String) Then
                    Dim s = If(Values, CStr(f.GetRawConstantValue()), f.Name)
                    result.Add(If(ToUpper, s.ToUpperInvariant(), s))
                End If
            Next
            Return result
        End Function
    End Class
End Namespace
