Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph

    ''' <summary>A column of the presentation data (e.g. "Area_Name", "MD_IND_1") and how it is sorted.</summary>
    Public Class Field

        Public Sub New()
        End Sub

        Public Sub New(ByVal fieldID As String, ByVal caption As String)
            Me.FieldID = fieldID
            Me.Caption = caption
        End Sub

        Public Property FieldID As String
        Public Property Caption As String
        Public Property SortType As OrderType = OrderType.Ascending

    End Class

    ''' <summary>Sort order of a field. Asc and Desc are the same values as Ascending and Descending.</summary>
    Public Enum OrderType
        Ascending = 0
        Asc = 0
        Descending = 1
        Desc = 1
    End Enum

End Namespace
