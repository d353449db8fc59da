''' <summary>
''' Base class for in-memory singleton caches based on keyed object values, with expiry.
''' </summary>
Public Class clsCacheBase
    ''' <summary>
    ''' One entry per full key; Key holds the name-prefixed key from CacheKey so a purge can remove
    ''' the entry without rebuilding the key.
    ''' </summary>
    Private Class DataItem
        Public Property Key As String
        Public Property Value As Object
        Public Property Expiry As DateTime
    End Class

    'singleton shared internal list of cached data
    '--------------------------------------------------------
    Private Shared _sharedCacheData As Dictionary(Of String, DataItem) = New Dictionary(Of String, DataItem)

    ''' <summary>
    ''' Counts entries from every cache instance, since the dictionary is shared, and includes
    ''' expired entries not yet purged.
    ''' </summary>
    Public Shared ReadOnly Property CachedItemsSize As Integer
        Get
            Return CachedData.Keys.Count
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the shared dictionary if it is ever Nothing, so callers never see a null
    ''' collection.
    ''' </summary>
    Private Shared ReadOnly Property CachedData As Dictionary(Of String, DataItem)
        Get
            If _sharedCacheData Is Nothing Then
                ResetCacheData()
            End If
            Return _sharedCacheData
        End Get
    End Property

    ''' <summary>
    ''' Name of the cache instance
    ''' </summary>
    ''' <returns>Name of the cache instance</returns>
    Public Property Name As String

    ''' <summary>
    '''  Length of time (span) that a cached value should be considered valid for
    ''' </summary>
    ''' <returns>Length of time that values should be considered valid for</returns>
    Public Property Duration As TimeSpan

    ''' <summary>
    ''' Create a new instance of a cache
    ''' </summary>
    ''' <param name="name">Name of the cache instance</param>
    ''' <param name="duration">Length of time, as a timespan, that a cached value should be considered valid for</param>
    Public Sub New(Optional name As String = Nothing, Optional duration As TimeSpan? = Nothing)
        Try
            'initialise the lock object if not already created
            If _lockObject Is Nothing Then _lockObject = New Object

            'set the cache name
            If String.IsNullOrEmpty(name) Then
                Me.Name = String.Empty
            Else
                Me.Name = name
            End If

            'set the cache duration
            If duration.HasValue Then
                Me.Duration = duration.Value
            Else
                ' With no duration given, values stay valid for five minutes.
                Me.Duration = New TimeSpan(0, 5, 0)
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.New", eErrorLevel.Medium, "", False, 0)
            ' A failure here empties the shared cache for every instance, not just this one.
            ResetCacheData()
        End Try
    End Sub

    'singleton thread locking object - used to ensure only a single user at a time can use the shared cache
    '---------------------------------------------------------------------------------------------------
    Private Shared _lockObject As New Object

    ''' <summary>
    ''' Gets a valid, cached value if one exists for a particular key
    ''' </summary>
    ''' <param name="key">A key representing the entry to search the cache for</param>
    ''' <param name="obj">An object, by reference, used to return the cached value to the caller (if cached value exists, null otherwise)</param>
    Public Function TryValue(ByVal key As String,
                  ByRef obj As Object) As Boolean
        Try
            ' The lock is shared, so all cache instances are serialised against each other.
            SyncLock _lockObject
                'Remove any values from the cache that are expired before trying to retrieve the value
                ClearExpiredValues()

                'Try to retrieve a valid value from the cache
                If CachedData.ContainsKey(CacheKey(key)) Then
                    ' True means the key is present; a stored Nothing still returns True with obj
                    ' set to Nothing.
                    obj = CachedData(CacheKey(key)).Value
                    Return True
                Else
                    obj = Nothing
                    Return False
                End If
            End SyncLock
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.TryValue", eErrorLevel.Medium, "", False, 0)
            ResetCacheData()
            obj = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gets or sets a valid, cached value for a particular key.
    ''' </summary>
    ''' <param name="key">A key representing the entry to search retrieve or to add a value to</param>
    Public Property Value(ByVal key As String) As Object
        Get
            Try
                SyncLock _lockObject
                    'Remove any values from the cache that are expired before trying to retrieve the value
                    ClearExpiredValues()

                    'Try to retrieve a valid value from the cache
                    If CachedData.ContainsKey(CacheKey(key)) Then
                        Return CachedData(CacheKey(key)).Value
                    Else
                        Return Nothing
                    End If
                End SyncLock
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.Value.Get", eErrorLevel.Medium, "", False, 0)
                ResetCacheData()
                Return Nothing
            End Try
        End Get
        Set(value As Object)
            Try
                SyncLock _lockObject
                    'Remove any values from the cache that are expired
                    ClearExpiredValues()

                    'Try to update a value from the cache
                    If CachedData.ContainsKey(CacheKey(key)) Then
                        ' Updating an existing key keeps its original expiry, so repeated sets do
                        ' not extend its life.
                        CachedData(CacheKey(key)).Value = value
                    Else
                        ' Expiry is set only on first add, e.g. added at 10:00:00 with the default
                        ' duration it is kept through 10:05:00 and purged after, since removal
                        ' needs Now > Expiry.
                        CachedData.Add(CacheKey(key), New DataItem With {.Key = CacheKey(key), .Value = value, .Expiry = TickPoint() + Me.Duration})
                    End If
                End SyncLock
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.Value.Set", eErrorLevel.Medium, "", False, 0)
                ResetCacheData()
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Gets a collection of cached values.
    ''' </summary>
    Public ReadOnly Property Values As IEnumerable(Of Object)
        Get
            Try
                SyncLock _lockObject
                    'Get the current values
                    If String.IsNullOrEmpty(Name) Then
                        ' Expired entries are not purged before this read. With an empty name,
                        ' values from every instance are returned.
                        Return CachedData.Values.Select(Function(x) x.Value).ToList
                    Else
                        Return CachedData.Values.Where(Function(x) x.Key.StartsWith(Name & ".")).Select(Function(x) x.Value).ToList
                    End If
                End SyncLock
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.Values", eErrorLevel.Medium, "", False, 0)
                ResetCacheData()
                Return Enumerable.Empty(Of Object)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Clear all values held in this cache instance
    ''' </summary>
    Public Sub Clear()
        Try
            SyncLock _lockObject
                ' An unnamed instance clears the whole shared cache, including entries of named
                ' instances.
                If String.IsNullOrEmpty(Name) Then
                    ResetCacheData()
                Else
                    ' Keys are copied to a list first because a Dictionary cannot be changed while
                    ' it is being enumerated.
                    Dim keyList As List(Of String) = CachedData.Keys.Where(Function(x) x.StartsWith(Name & ".")).ToList
                    For Each key As String In keyList
                        CachedData.Remove(key)
                    Next
                End If
            End SyncLock
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.Clear", eErrorLevel.Medium, "", False, 0)
            ResetCacheData()
        End Try
    End Sub

    ''' <summary>
    ''' Remove an item from the cache
    ''' </summary>
    Public Sub Remove(ByVal key As String)
        Try
            SyncLock _lockObject
                ' Removing a key that is absent does nothing.
                CachedData.Remove(CacheKey(key))
            End SyncLock
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.Remove", eErrorLevel.Medium, "", False, 0)
            ResetCacheData()
        End Try
    End Sub

    ''' <summary>
    ''' Returns date/time of the current 'tick point' - override this function in a derived class in order to use a different
    ''' time source for cache expiry (for example, to make the OS uptime the source of time for cache expiry)
    ''' </summary>
    Protected Overridable Function TickPoint() As Date
        ' Local clock time. A clock change moves every expiry check with it.
        Return Date.Now
    End Function

    Private Function CacheKey(ByVal key As String) As String
        ' For example name "Sites" and key "12" give "Sites.12"; an empty name gives ".12".
        Return Name & "." & key
    End Function

    ''' <summary>
    ''' Shared throttle: the purge runs at most once per second across all instances.
    ''' </summary>
    Private Shared _nextExpiryClean As Date = Date.MinValue
    Private Sub ClearExpiredValues()
        Dim Now As Date = TickPoint()

        If Now >= _nextExpiryClean Then
            _nextExpiryClean = DateAdd(DateInterval.Second, 1, Now)

            ' Each entry is judged by its own expiry, whichever instance added it. The list
            ' snapshot allows removal during the loop.
            For Each key As String In CachedData.Values.Where(Function(x) Now > x.Expiry).Select(Function(x) x.Key).ToList()
                CachedData.Remove(key)
            Next
        End If
    End Sub

    Private Shared Sub ResetCacheData()
        Try
            ' SyncLock is re-entrant on the same thread, so this is safe to call from inside the
            ' other locked sections.
            SyncLock _lockObject
                _sharedCacheData = New Dictionary(Of String, DataItem)
            End SyncLock
        Catch ex As Exception
            ' A logging failure is swallowed so the reset never throws out of a caller's Catch
            ' block.
            Try
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCache.ResetCacheData", eErrorLevel.Medium, "", False, 0)
            Catch

            End Try
        End Try
    End Sub

End Class
