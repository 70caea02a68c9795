' Stand-in helper for the Infragistics.Win settings objects: holds the values and appearances a
' settings object is given, and reports each change so the control showing them can repaint.
Namespace Infragistics.Win

    Friend NotInheritable Class SettingBag

        Private ReadOnly moValues As New Dictionary(Of String, Object)
        Private ReadOnly moAppearances As New Dictionary(Of String, Appearance)
        Private ReadOnly moChanged As Action

        Public Sub New(ByVal changed As Action)
            moChanged = changed
        End Sub

        Public Function GetValue(Of T)(ByVal name As String, ByVal defaultValue As T) As T
            Dim o As Object = Nothing
            If moValues.TryGetValue(name, o) Then Return CType(o, T)
            Return defaultValue
        End Function

        Public Sub SetValue(ByVal name As String, ByVal value As Object)
            moValues(name) = value
            RaiseChanged()
        End Sub

        ''' <summary>An appearance is made on first use, as the grid's own objects are.</summary>
        Public Function GetAppearance(ByVal name As String) As Appearance
            Dim a As Appearance = Nothing
            If Not moAppearances.TryGetValue(name, a) Then
                a = New Appearance()
                AddHandler a.Changed, AddressOf Appearance_Changed
                moAppearances(name) = a
            End If
            Return a
        End Function

        Public Sub SetAppearance(ByVal name As String, ByVal value As Appearance)
            Dim a As Appearance = Nothing
            If moAppearances.TryGetValue(name, a) Then RemoveHandler a.Changed, AddressOf Appearance_Changed
            If value Is Nothing Then
                moAppearances.Remove(name)
            Else
                AddHandler value.Changed, AddressOf Appearance_Changed
                moAppearances(name) = value
            End If
            RaiseChanged()
        End Sub

        Public Sub Clear()
            For Each a As Appearance In moAppearances.Values
                RemoveHandler a.Changed, AddressOf Appearance_Changed
            Next
            moAppearances.Clear()
            moValues.Clear()
            RaiseChanged()
        End Sub

        Private Sub Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs)
            RaiseChanged()
        End Sub

        Private Sub RaiseChanged()
            If moChanged IsNot Nothing Then moChanged()
        End Sub

    End Class

End Namespace
