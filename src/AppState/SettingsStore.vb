Namespace AppState
    ''' <summary>
    ''' The program's settings file: one key=value a line. Values are read when it is made; they
    ''' are written back by Save, or on Dispose when SaveOnDispose is set.
    ''' </summary>
    Public Class SettingsStore
        Implements IDisposable

        Public SaveOnDispose As Boolean = False
        Private ReadOnly _path As String
        Private ReadOnly _values As New Specialized.NameValueCollection

        Public Sub New(ByVal path As String)
            _path = path
            If Not IO.File.Exists(path) Then Return
            For Each line As String In IO.File.ReadAllLines(path)
                Dim cut As Integer = line.IndexOf("="c)
                If cut >= 0 Then _values(line.Substring(0, cut)) = line.Substring(cut + 1)
            Next
        End Sub

        Public Property Value(ByVal key As String) As String
            Get
                Return If(_values(key), "")
            End Get
            Set(ByVal text As String)
                _values(key) = text
            End Set
        End Property

        Public Sub Save()
            Dim lines As New Text.StringBuilder
            For Each key As String In _values.Keys
                lines.Append(key).Append("="c).Append(_values(key)).Append(vbLf)
            Next
            IO.File.WriteAllText(_path, lines.ToString)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If SaveOnDispose Then Save()
        End Sub
    End Class
End Namespace
