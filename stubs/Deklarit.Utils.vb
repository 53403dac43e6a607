' Stand-in for the generator runtime's utilities (namespace Deklarit.Utils): its message
' resources and the small helpers the adapters call. Written from the project's calls.
Namespace Deklarit.Utils

    ''' <summary>
    ''' The runtime's messages, looked up by key; {0} takes the table's readable name.
    ''' </summary>
    Public Class ResourceManager
        Inherits System.Resources.ResourceManager

        Public Shared ReadOnly Property Instance As New ResourceManager()

        Private ReadOnly m_Messages As New Dictionary(Of String, String) From {
            {"inex", "The {0} record does not exist."},
            {"nulldset", "The DataSet is not of the type this adapter works with."},
            {"lock", "The {0} record is locked by another user."},
            {"waschg", "The {0} record was changed by another user since it was read."},
            {"del", "The record cannot be deleted: {0} records still refer to it."},
            {"refinterror", "A related record that this record refers to does not exist."},
            {"noupdate", "This record cannot be updated."}
        }

        Private Sub New()
        End Sub

        Public Overrides Function GetString(ByVal name As String) As String
            Return GetString(name, Nothing)
        End Function

        Public Overrides Function GetString(ByVal name As String, ByVal culture As Globalization.CultureInfo) As String
            Dim message As String = Nothing
            m_Messages.TryGetValue(name, message)
            Return message
        End Function
    End Class

    Public NotInheritable Class Mode
        Private Sub New()
        End Sub

        Public Shared Function FromRowState(ByVal state As DataRowState) As StatementType
            Select Case state
                Case DataRowState.Added
                    Return StatementType.Insert
                Case DataRowState.Modified
                    Return StatementType.Update
                Case DataRowState.Deleted
                    Return StatementType.Delete
                Case Else
                    Return StatementType.Select
            End Select
        End Function
    End Class

    Public NotInheritable Class StringUtil
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Compares a kept value with a stored string, trailing blanks aside; Nothing and DBNull
        ''' stand for the empty string.
        ''' </summary>
        Public Shared Function ObjectStringEquals(ByVal value As Object, ByVal stored As String) As Boolean
            Dim text As String = If(value Is Nothing OrElse Convert.IsDBNull(value), String.Empty, value.ToString())
            Return String.Equals(text.TrimEnd(), If(stored, String.Empty).TrimEnd(), StringComparison.Ordinal)
        End Function

        Public Shared Function RTrim(ByVal value As String) As String
            Return If(value, String.Empty).TrimEnd()
        End Function

        Public Shared Function PadRight(ByVal value As String, ByVal length As Integer, ByVal pad As String) As String
            Return If(value, String.Empty).PadRight(length, pad(0))
        End Function
    End Class

    Public NotInheritable Class BlobUtil
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Compares a kept value with stored bytes by content; Nothing and DBNull stand for no bytes.
        ''' </summary>
        Public Shared Function IsEqual(ByVal value As Object, ByVal stored As Byte()) As Boolean
            Dim kept As Byte() = If(TryCast(value, Byte()), New Byte() {})
            Return kept.AsSpan().SequenceEqual(If(stored, New Byte() {}))
        End Function
    End Class

    Public NotInheritable Class DateTimeUtil
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Compares a kept date with a stored one; Nothing and DBNull stand for the empty date.
        ''' </summary>
        Public Shared Function ObjectDateEquals(ByVal value As Object, ByVal stored As DateTime) As Boolean
            Dim kept As DateTime = If(value Is Nothing OrElse Convert.IsDBNull(value), DateTime.MinValue, CDate(value))
            Return kept = stored
        End Function

        ''' <summary>
        ''' The date part of a date value; a value that is no date is returned as it is.
        ''' </summary>
        Public Shared Function ResetTime(ByVal value As Date) As Date
            Return value.Date
        End Function

        Public Shared Function ResetTimeObject(ByVal value As Object) As Object
            If TypeOf value Is DateTime Then Return CDate(value).Date
            Return value
        End Function
    End Class

    Public NotInheritable Class DataSetUtil
        Private Sub New()
        End Sub

        ''' <summary>
        ''' A detached row of the same table holding the row's original values.
        ''' </summary>
        Public Shared Function CloneOriginalDataRow(ByVal row As DataRow) As DataRow
            Dim copy As DataRow = row.Table.NewRow()
            For Each column As DataColumn In row.Table.Columns
                copy(column) = row(column, DataRowVersion.Original)
            Next
            Return copy
        End Function
    End Class

End Namespace
