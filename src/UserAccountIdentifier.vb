''' <summary>
''' Identifies an account by username plus post office.
''' </summary>
Public Class UserAccountIdentifier

    Public ReadOnly Property Username As String
    Public ReadOnly Property PostofficeName As String

    Public Sub New(Username As String, PostofficeName As String)
        Me.Username = Username
        Me.PostofficeName = PostofficeName
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        If ReferenceEquals(obj, Me) Then Return True

        'Must be non-null and of the same type
        If obj Is Nothing OrElse obj.GetType() IsNot Me.GetType() Then Return False

        Dim id = CType(obj, UserAccountIdentifier)

        ' Both names must match with the = operator.
        Return id.Username = Me.Username AndAlso
            id.PostofficeName = Me.PostofficeName
    End Function

    ' Equal identifiers give equal texts, so they hash alike in a Dictionary or HashSet.
    Public Overrides Function GetHashCode() As Integer
        Return ToString().GetHashCode()
    End Function

    Public Overrides Function ToString() As String
        ' Example: bob in po1 gives "bob@po1".
        Return String.Format("{0}@{1}", Username, PostofficeName)
    End Function
End Class
