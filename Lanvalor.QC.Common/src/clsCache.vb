''' <summary>
''' Wraps a single clsCacheBase instance in a strongly typed view. Reads cast the stored objects to
''' T, while writes, Name, Duration, Clear and Remove pass straight through to that same instance.
''' Item is another name for the default Value property, and CachedItemsSize is read from
''' clsCacheBase itself rather than from this instance.
''' </summary>
Public Class clsCache(Of T)
    Private ReadOnly _base As clsCacheBase

    Public Shared ReadOnly Property CachedItemsSize() As Integer
        Get
            Return clsCacheBase.CachedItemsSize
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _base.Name
        End Get
        Set(ByVal value As String)
            _base.Name = value
        End Set
    End Property

    Public Property Duration() As TimeSpan
        Get
            Return _base.Duration
        End Get
        Set(ByVal value As TimeSpan)
            _base.Duration = value
        End Set
    End Property

    Public Sub New()
        Me.New(Nothing, Nothing)
    End Sub

    Public Sub New(ByVal name As String, Optional ByVal duration? As TimeSpan = Nothing)
        Try
            _base = New clsCacheBase(name, duration)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.New", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the base lookup's result. On a hit, obj receives the cast value. On a miss, or when
    ''' the lookup or cast throws, obj gets Nothing (the default of T, e.g. 0 for Integer); an
    ''' exception is also logged and yields False.
    ''' </summary>
    Public Function [TryValue](ByVal key As String, ByRef obj As T) As Boolean
        Try
            Dim result = Nothing
            Dim res = _base.TryValue(key, result)
            If res Then
                obj = CType(result, T)
            Else
                obj = Nothing
            End If
            Return res

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.TryValue", eErrorLevel.Medium, "", False, 0)
            obj = Nothing
            Return False
        End Try
    End Function

    Default Public Property Value(ByVal key As String) As T
        Get
            Dim result As Object = _base.Value(key)
            ' When the base returns Nothing, the result is T's default, so for a value type such
            ' as Integer an absent entry and a stored 0 read the same.
            If result Is Nothing Then
                Return Nothing
            Else
                Return CType(result, T)
            End If
        End Get
        Set(ByVal value As T)
            _base.Value(key) = value
        End Set
    End Property

    ''' <summary>
    ''' The same entry as Value, by its other name.
    ''' </summary>
    Public Property Item(ByVal key As String) As T
        Get
            Return Value(key)
        End Get
        Set(ByVal value As T)
            Me.Value(key) = value
        End Set
    End Property

    Public ReadOnly Property Values() As IEnumerable(Of T)
        Get
            Return _base.Values.[Select](Function(x) CType(x, T))
        End Get
    End Property

    Public Sub Clear()
        _base.Clear()
    End Sub

    Public Sub Remove(ByVal key As String)
        _base.Remove(key)
    End Sub

End Class
