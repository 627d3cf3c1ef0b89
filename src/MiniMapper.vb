''' <summary>
''' Names the table column a DTO property is filled from.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class MapFromAttribute
    Inherits Attribute

    Public ReadOnly Property Columna As String

    Public Sub New(columna As String)
        _Columna = columna
    End Sub

End Class

''' <summary>
''' Fills DTOs from the rows of a table through their MapFromAttribute columns.
''' </summary>
Friend NotInheritable Class MiniMapper

    ''' <summary>
    ''' One T per row. Each property with the attribute takes its column's value converted to the
    ''' property's type (Nullable(Of T) to T); DBNull and absent columns leave the default.
    ''' </summary>
    Friend Shared Function MapList(Of T As New)(dt As DataTable) As List(Of T)
        Dim propiedades = GetType(T).GetProperties().
            Select(Function(p) New With {.Propiedad = p, .Atributo = p.GetCustomAttributes(GetType(MapFromAttribute), True).Cast(Of MapFromAttribute).FirstOrDefault(),
                                         .Tipo = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)}).
            Where(Function(x) x.Atributo IsNot Nothing AndAlso dt.Columns.Contains(x.Atributo.Columna)).ToList()

        Dim lista As New List(Of T)
        For Each fila As DataRow In dt.Rows
            Dim item As New T
            For Each x In propiedades
                Dim valor = fila(x.Atributo.Columna)
                If valor Is DBNull.Value Then Continue For
                x.Propiedad.SetValue(item, If(x.Tipo.IsInstanceOfType(valor), valor, Convert.ChangeType(valor, x.Tipo, Globalization.CultureInfo.InvariantCulture)))
            Next
            lista.Add(item)
        Next
        Return lista
    End Function

End Class
