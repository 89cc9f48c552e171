' Keeps the user's favourite retriever/definition pairs in one lazily created shared instance. The
' list is loaded from the "Favorites" registry subkey when the instance is built, and the whole
' subkey is rewritten after every add or remove. Two favourites are equal when both RetrieverID
' and DefinitionID match, so Contains and Remove ignore Position. Lookups by retriever run through
' a private matcher whose Predicate is handed to List.FindAll.
Imports Microsoft.Win32
Imports WCaptureXLib
Imports Pelbenor.RegisteredRetrieverClassesEnum


Public Class FavoritesManager
    Public Class FavoriteDefinition
        Implements IEquatable(Of FavoriteDefinition)
        Public Property RetrieverID As String
        Public Property DefinitionID As String
        Public Property Position As Int32

        ''' <summary>
        ''' And, not AndAlso, so both comparisons always run; the comparison is case-sensitive,
        ''' unlike IsDefinitionInFavorites.
        ''' </summary>
        Public Overloads Function Equals(other As FavoriteDefinition) As Boolean Implements System.IEquatable(Of FavoriteDefinition).Equals
            Return (Me.DefinitionID = other.DefinitionID) And (Me.RetrieverID = other.RetrieverID)
        End Function


    End Class

    ''' <summary>
    ''' Captures the ids so that an instance method can serve as the FindAll delegate; an empty
    ''' definition id means "match on retriever only".
    ''' </summary>
    Private Class FavoritesDefinitionMatcher
        Private _retrieverId As String
        Private _definitionId As String

        Public Sub New(sRetrieverId As String, sDefinitionId As String)
            _retrieverId = sRetrieverId
            _definitionId = sDefinitionId
        End Sub

        Public Sub New(sRetrieverId As String)
            _retrieverId = sRetrieverId
            _definitionId = ""
        End Sub

        Public Function Predicate(f As FavoriteDefinition) As Boolean
            ' Example: a matcher built with ("R1") accepts any favourite of retriever "R1"; one
            ' built with ("R1","D2") also requires DefinitionID "D2".
            If _definitionId <> "" Then Return (f.RetrieverID = _retrieverId) And (f.DefinitionID = _definitionId)
            Return f.RetrieverID = _retrieverId
        End Function
    End Class

    Private Shared _Instance As FavoritesManager
    Private _collFavorites As New List(Of FavoriteDefinition)

    ''' <summary>
    ''' Double-checked locking: the outer test skips the lock once the instance exists, and the
    ''' inner test stops two threads that both saw Nothing from each building one (construction
    ''' reads the registry).
    ''' </summary>
    Public Shared Function Instance() As FavoritesManager

        If _Instance Is Nothing Then
            SyncLock GetType(FavoritesManager)
                If _Instance Is Nothing Then
                    _Instance = New FavoritesManager()
                End If
            End SyncLock
        End If
        Return _Instance
    End Function

    Private Sub New()
        _loadState()

    End Sub


    Public Sub AddFavorite(sRetrieverID As String, sDefinitionId As String)
        ' The prefix test ignores case, so "InternetCheck2" or "EmptyTermX" is never stored.
        If sRetrieverID.toLower().StartsWith("internetcheck") Or sRetrieverID.toLower().StartsWith("emptyterm") Then Exit Sub
        Dim fAdd As New FavoriteDefinition()
        fAdd.RetrieverID = sRetrieverID
        fAdd.DefinitionID = sDefinitionId
        ' Position is one past the current count: with 3 favourites stored, the new one gets 4.
        fAdd.Position = _collFavorites.Count + 1
        ' A pair already present is not added again, but the registry is still rewritten.
        If Not _collFavorites.Contains(fAdd) Then _collFavorites.Add(fAdd)
        _saveState()

    End Sub

    Public Sub MoveFavoriteUp(sRetrieverID, sDefinitionId)

    End Sub

    Public Sub MoveFavoriteDown(sRetrieverID, sDefinitionId)

    End Sub

    ''' <summary>
    ''' The probe carries only the ids; Remove uses the IEquatable Equals, so any Position matches.
    ''' Only the first equal entry is removed, nothing happens if none exists, and state is saved
    ''' either way.
    ''' </summary>
    Public Sub RemoveFavorite(sRetrieverID, sDefinitionId)


        Dim fRemove As New FavoriteDefinition()
        fRemove.RetrieverID = sRetrieverID
        fRemove.DefinitionID = sDefinitionId
        _collFavorites.Remove(fRemove)
        _saveState()


    End Sub


    Public Function GetFavoritesByRetrieverId(sRetrieverID) As List(Of FavoriteDefinition)
        Dim matcher As New FavoritesDefinitionMatcher(sRetrieverID)
        Dim favesFromRetriever As List(Of FavoriteDefinition) = _collFavorites.FindAll(AddressOf matcher.Predicate)
        Return favesFromRetriever
    End Function

    ''' <summary>
    ''' Returns the live list rather than a copy, so a caller's changes reach the registry only at
    ''' the next add or remove.
    ''' </summary>
    Public Function GetAllFavorites() As List(Of FavoriteDefinition)
        Return _collFavorites

    End Function

    Public Function GetFavoriteDefsByRetrieverList(ByRef retrieverList As List(Of DefinitionRetrieverBase)) As List(Of FavoriteDefinition)

        Dim lFaves As New List(Of FavoriteDefinition)

        ' Results follow the order of the retriever list; retrievers whose IsFavorite is False
        ' contribute nothing.
        For Each retriever As DefinitionRetrieverBase In SelectRetrieversWithFavorites(retrieverList)
            lFaves.AddRange(Me.GetFavoritesByRetrieverId(retriever.RetrieverID))
        Next

        Return lFaves
    End Function

    Public Function SelectRetrieversWithFavorites(ByRef retrieverList As List(Of DefinitionRetrieverBase)) As List(Of DefinitionRetrieverBase)


        Dim lRetrieversWithFaves As New List(Of DefinitionRetrieverBase)

        For Each retriever As DefinitionRetrieverBase In retrieverList
            If retriever.IsFavorite Then lRetrieversWithFaves.Add(retriever)
        Next

        Return lRetrieversWithFaves
    End Function

    Public ReadOnly Property FavoritesCount()
        Get
            Return _collFavorites.Count
        End Get
    End Property


    ''' <summary>
    ''' Each child key under "Favorites" becomes one entry, with a missing id value read as an empty
    ''' string; list order follows GetSubKeyNames.
    ''' </summary>
    Private Sub _loadState()
        Dim rKey As RegistryKey = Utils.GetPelbenorRegistry().CreateSubKey("Favorites")
        Dim slNames() As String = rKey.GetSubKeyNames()

        Dim fLoad As FavoriteDefinition

        For i = 0 To slNames.Length - 1
            fLoad = New FavoriteDefinition()
            Dim rFave As RegistryKey = rKey.OpenSubKey(slNames(i))
            fLoad.DefinitionID = rFave.GetValue("DefinitionID", "")
            fLoad.RetrieverID = rFave.GetValue("RetrieverID", "")
            fLoad.Position = rFave.GetValue("Position", "")
            rFave.Close()
            _collFavorites.Add(fLoad)
        Next
        rKey.Close()

    End Sub

    ''' <summary>
    ''' Deleting the whole tree before writing means the registry holds exactly the current list.
    ''' Two favourites become the subkeys Favorite0 and Favorite1, in list order.
    ''' </summary>
    Private Sub _saveState()
        Utils.GetPelbenorRegistry().DeleteSubKeyTree("Favorites")
        Dim rKey As RegistryKey = Utils.GetPelbenorRegistry().CreateSubKey("Favorites")
        Dim rFave As RegistryKey

        For i = 0 To _collFavorites.Count - 1
            rFave = rKey.CreateSubKey("Favorite" & i)
            rFave.SetValue("RetrieverID", _collFavorites(i).RetrieverID)
            rFave.SetValue("DefinitionID", _collFavorites(i).DefinitionID)
            rFave.SetValue("Position", _collFavorites(i).Position)
            rFave.Close()
        Next
        rKey.Close()
    End Sub

    Public Function IsDefinitionInFavorites(sDefinitionID As String) As Boolean
        Dim bIsThere As Boolean = False
        For Each f In _collFavorites
            ' Compares lower-cased ids and stops at the first match.
            If f.DefinitionID.ToLower() = sDefinitionID.ToLower() Then
                bIsThere = True
                Exit For
            End If
        Next
        Return bIsThere
    End Function

    Public Function IsRetrieverInFavorites(sRetrieverId As String) As Boolean
        Dim bIsThere As Boolean = False
        For Each f In _collFavorites
            ' The comparison is case-sensitive; the loop keeps going after a match, which leaves
            ' the result unchanged.
            If f.RetrieverID = sRetrieverId Then
                bIsThere = True
            End If
        Next
        Return bIsThere
    End Function
End Class
