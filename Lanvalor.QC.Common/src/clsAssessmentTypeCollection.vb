' Tracks which assessment types are linked to one assessment as multi entries. It starts from the
' rows GetAssessmentTypeMulti returns, lets callers Add and Remove types in memory, and has Save
' write only the difference back. Every ID is resolved through AllAssessmentTypes, a per-user list
' cached for 30 minutes, so a type outside that list is ignored when loading and comparing. Shared
' helpers filter or extend that list into managed, reporting and QAS views, each cached per user
' under its own key in the "assessmentTypeList" cache.
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

<Serializable>
Public Class clsAssessmentTypeCollection

    Public Property UserID As Integer
    Public Property AssessmentID As Integer
    Public Property ParentAssessmentTypeID As Integer
    Public Property AssessmentTypes As List(Of clsAssessmentType)

    ''' <summary>
    ''' parentAssessmentTypeID is stored but not checked while loading, so a stored row for the
    ''' parent type is still loaded; only Add and the managed lists leave it out.
    ''' </summary>
    Public Sub New(userID As Integer, assessmentID As Integer, Optional parentAssessmentTypeID As Integer = -1)
        Me.UserID = userID
        Me.AssessmentID = assessmentID
        Me.ParentAssessmentTypeID = parentAssessmentTypeID
        Dim admin As New clsAssessmentAdmin(userID)
        Me.AssessmentTypes = New List(Of clsAssessmentType)
        Dim tb As DataTable = admin.GetAssessmentTypeMulti(assessmentID)
        For Each row As DataRow In tb.Rows
            ' ByID returns Nothing for an ID not in AllAssessmentTypes for this user; such a type is left out.
            Dim at As clsAssessmentType = ByID(row("AssessmentTypeID"))
            If at IsNot Nothing Then Me.AssessmentTypes.Add(at)
        Next
    End Sub
    Public Function Save() As Boolean
        ' remove collects the AssessmentTypeMultiID of each row to delete, while existing holds
        ' the stored links as type objects.
        Dim remove As New List(Of Integer)
        Dim existing As New List(Of clsAssessmentType)
        Dim admin As New clsAssessmentAdmin(Me.UserID)
        Dim tb As DataTable = admin.GetAssessmentTypeMulti(Me.AssessmentID)

        For Each row As DataRow In tb.Rows
            ' As in New, a type not in the user's list is left out, so its row is neither removed nor added.
            Dim at As clsAssessmentType = ByID(row("AssessmentTypeID"))
            If at IsNot Nothing Then existing.Add(at)
        Next
        ' Except uses default equality, which clsAssessmentType doesn't override, so items match
        ' only as the same object instances. E.g. stored 3 and 5 with 5 and 8 in memory: the row
        ' for 3 is deleted and a row for 8 is added.
        Dim removeList = existing.Except(Me.AssessmentTypes).ToList
        For Each row As DataRow In tb.Rows
            Dim atID As Integer = row("AssessmentTypeID")
            If removeList.Exists(Function(x) x.ID = atID) Then
                ' The multi ID is read before Delete, because a loaded row is only marked Deleted;
                ' it stays in Rows, so the loop can go on.
                remove.Add(row("AssessmentTypeMultiID"))
                row.Delete()
            End If
        Next
        For Each at As clsAssessmentType In Me.AssessmentTypes.Except(existing).ToList
            Dim row As DataRow = tb.NewRow
            ' New rows set only AssessmentTypeID; every other column keeps its default.
            row("AssessmentTypeID") = at.ID
            tb.Rows.Add(row)
        Next
        Dim fHasError As Boolean = False

        ' The table is saved first, then each removed ID is deleted separately. A failure sets
        ' fHasError, but later calls still run, and the result is True only if all of them
        ' succeed.
        If Not admin.SaveAssessmentTypeMulti(tb) Then fHasError = True
        For Each x In remove
            If Not admin.DeleteAssessmentTypeMulti(x) Then fHasError = True
        Next
        Return Not fHasError
    End Function
    Public Sub Add(ByVal assessmentTypeID As Integer)
        ' Skips the parent type and any ID already listed, so the list holds each ID once.
        If assessmentTypeID <> Me.ParentAssessmentTypeID AndAlso Not AssessmentTypes.Exists(Function(x) x.ID = assessmentTypeID) Then
            Me.AssessmentTypes.Add(ByID(assessmentTypeID))
        End If
    End Sub
    Public Sub Add(ByVal assessmentType As clsAssessmentType)
        If assessmentType.ID <> Me.ParentAssessmentTypeID AndAlso Not AssessmentTypes.Exists(Function(x) x.ID = assessmentType.ID) Then
            Me.AssessmentTypes.Add(assessmentType)
        End If
    End Sub

    ''' <summary>
    ''' True only when a matching item was found and removed; the object overload matches by ID
    ''' alone, not by instance.
    ''' </summary>
    Public Function Remove(ByVal assessmentTypeID As Integer) As Boolean
        If Me.AssessmentTypes.Exists(Function(x) x.ID = assessmentTypeID) Then
            Return Me.AssessmentTypes.Remove(Me.AssessmentTypes.First(Function(x) x.ID = assessmentTypeID))
        End If
        Return False
    End Function
    Public Function Remove(ByVal assessmentType As clsAssessmentType) As Boolean
        Return Me.Remove(assessmentType.ID)
    End Function

    Public Function ManagedAssessmentTypes() As List(Of clsAssessmentType)
        Return ManagedAssessmentTypes(Me.UserID, Me.ParentAssessmentTypeID)
    End Function

    ''' <summary>
    ''' False passes -1, so only type 1 is left out.
    ''' </summary>
    Public Function ManagedAssessmentTypes(dontIncludeParentType As Boolean) As List(Of clsAssessmentType)
        If dontIncludeParentType Then
            Return ManagedAssessmentTypes(Me.UserID, Me.ParentAssessmentTypeID)
        Else
            Return ManagedAssessmentTypes(Me.UserID, -1)
        End If
    End Function

    Public Shared Function ManagedAssessmentTypes(userID As Integer, dontIncludeAssessmentTypeID As Integer) As List(Of clsAssessmentType)
        ' Type 1 is always left out, along with the given ID.
        Return (From x In AllAssessmentTypes(userID) Where Not x.ID = 1 And Not x.ID = dontIncludeAssessmentTypeID).ToList
    End Function
    Public Shared Function ManagedAssessmentTypes(userID As Integer) As List(Of clsAssessmentType)
        Return (From x In AllAssessmentTypes(userID) Where Not x.ID = 1).ToList
    End Function

    Public Function ReportAssessmentTypes() As List(Of clsAssessmentType)
        Return ReportAssessmentTypes(Me.UserID)
    End Function

    Public Shared Function ReportAssessmentTypes(userID As Integer) As List(Of clsAssessmentType)
        ' Cached under a key per user, as AllAssessmentTypes is, e.g. user 42 uses "reportAssessmentTypes42".
        Dim cache As New clsCache(Of List(Of clsAssessmentType))("assessmentTypeList")
        Dim cacheKey As String = "reportAssessmentTypes" + userID.ToString
        Dim assmntTypeList = cache(cacheKey)
        If assmntTypeList Is Nothing Then
            Try
                assmntTypeList = New List(Of clsAssessmentType)
                Dim tb As DataTable = OpenDataTable(New clsDataLookup(userID).GetAssessmentTypeReportingCommand())
                For Each row As DataRow In tb.Rows
                    ' A null ID becomes 0.
                    Dim atID As Integer = NullToZero(row.Item("AssessmentTypeID"))
                    Dim atName As String = ConvString(row.Item("AssessmentType"))
                    ' The object from AllAssessmentTypes is reused when present; otherwise a new
                    ' one is built from this row's name.
                    Dim at As clsAssessmentType = ByID(userID, atID)
                    If at Is Nothing Then
                        at = New clsAssessmentType(userID) With {.ID = atID, .Name = atName}
                    End If
                    assmntTypeList.Add(at)
                Next
                cache(cacheKey) = assmntTypeList
            Catch ex As Exception
                ' Nothing is returned and nothing is cached, so the next call runs the query
                ' again.
                assmntTypeList = Nothing
            End Try
        End If
        Return assmntTypeList
    End Function
    Public Function AllAssessmentTypes() As List(Of clsAssessmentType)
        Return AllAssessmentTypes(Me.UserID)
    End Function
    Public Shared Function AllAssessmentTypes(userID As Integer) As List(Of clsAssessmentType)
        ' Entries expire after 30 minutes; until then the cached list is returned as it is.
        Dim cache As New clsCache(Of List(Of clsAssessmentType))("assessmentTypeList", New TimeSpan(0, 30, 0))
        Dim cacheKey As String = "allAssessmentTypes" + userID.ToString
        Dim listAT = cache(cacheKey)
        If listAT Is Nothing Then
            Try
                listAT = New List(Of clsAssessmentType)
                Dim tb As DataTable = OpenDataTable(New clsDataLookup(userID).GetAssessmentTypeCommand())
                For Each row As DataRow In tb.Rows
                    ' Columns are read by position: 0 is the ID, 1 the name.
                    listAT.Add(New clsAssessmentType(userID) With {.ID = row(0), .Name = row(1).ToString})
                Next
                cache(cacheKey) = listAT
            Catch ex As Exception
                ' As in ReportAssessmentTypes, a failure returns Nothing and leaves the cache
                ' empty.
                listAT = Nothing
            End Try
        End If
        Return listAT
    End Function

    Public Shared Function AllQASAssessmentTypes(userID As Integer, dontIncludeAssessmentTypeID As Integer) As List(Of clsAssessmentType)
        Return (From x In AllQASAssessmentTypes(userID) Where Not x.ID = dontIncludeAssessmentTypeID).ToList
    End Function
    Public Shared Function AllQASAssessmentTypes(userID As Integer) As List(Of clsAssessmentType)
        Dim cache As New clsCache(Of List(Of clsAssessmentType))("assessmentTypeList", New TimeSpan(0, 30, 0))
        Dim cacheKey As String = "allQASAssessmentTypes" + userID.ToString
        Dim listAT = cache(cacheKey)
        If listAT Is Nothing Then
            Try
                listAT = New List(Of clsAssessmentType)
                Dim tb As DataTable = OpenDataTable(New clsDataLookup(userID).GetQASAssessmentTypeCommand())
                For Each row As DataRow In tb.Rows
                    Dim id As Integer = row.Item("AssessmentTypeID")
                    ' A null SignOff stays Nothing rather than becoming False.
                    Dim signOff As Nullable(Of Boolean) = If(IsNull(row.Item("SignOff")), Nothing, CType(row.Item("SignOff"), Nullable(Of Boolean)))
                    Dim at = ByID(userID, id)
                    ' A QAS type missing from the user's own list is left out.
                    If at Is Nothing Then Continue For
                    ' SignOff is set on the instance ByID takes from the AllAssessmentTypes list,
                    ' not on a copy.
                    at.SignOff = signOff
                    listAT.Add(at)
                Next
                cache(cacheKey) = listAT
            Catch ex As Exception
                listAT = Nothing
            End Try
        End If
        Return listAT
    End Function
    Public Shared Function IsQAS(userID As Integer, assessmentTypeID As Integer) As Boolean
        ' True only when the type is in the user's QAS list.
        Return AllQASAssessmentTypes(userID).Exists(Function(x) x.ID = assessmentTypeID)
    End Function
    Public Function ByID(ByVal assessmentTypeID As Integer) As clsAssessmentType
        Return ByID(Me.UserID, assessmentTypeID)
    End Function


    Public Shared Function ByID(ByVal UserID As Integer, assessmentTypeID As Integer) As clsAssessmentType
        ' Returns Nothing when the ID isn't in the user's list.
        Return AllAssessmentTypes(UserID).Where(Function(x) x.ID = assessmentTypeID).FirstOrDefault
    End Function
End Class
