' Captures and later re-applies the editable state of a shape tree reached through late-bound
' objects: parameter expressions, curve expressions of profile paths, and the X/Y/Z position
' expressions and locks. d picks a traversal by shape type. It records each parameter component it
' visits and flattens the expression strings into two string arrays. For sub-shapes of a group or
' history it creates child BackupParams instances, so the backup mirrors the tree.
' RestoreParameters walks that tree children first and writes the strings back by position, so
' restore must visit components in the same order, with the same path filters, as backup. d must
' run on an instance before RestoreParams, because the lists it creates are read there.
Imports GARDENIASafeLib.Utils

Public Class BackupParams

    ''' <summary>
    ''' Shape whose state is captured; it has no declared type, so every member access on it is
    ''' late-bound.
    ''' </summary>
    Private m_objShape

    ''' <summary>
    ''' One entry per parameter, in the order of the components in m_cArrayParam and, within each,
    ''' of GetParameterAt; restore reads it with a single running index.
    ''' </summary>
    Private m_strExprParameters() As String
    ''' <summary>
    ''' Two entries per curve (variable 1, then variable 2) for each backed-up path, in traversal
    ''' order.
    ''' </summary>
    Private m_strExprPathProfile() As String

    Private m_bLockX As Boolean
    Private m_bLockY As Boolean
    Private m_bLockZ As Boolean
    Private m_strExprPosX As String
    Private m_strExprPosY As String
    Private m_strExprPosZ As String

    Private m_cArrayParam As ArrayList
    ''' <summary>
    ''' Child BackupParams, one per sub-shape backed up recursively; restore handles them before
    ''' this shape.
    ''' </summary>
    Private m_cArrayBackupShapes As ArrayList

    Public Sub New(ByVal objShape)
        m_objShape = objShape
    End Sub
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only sets the target shape; nothing is captured until d is called without an argument.
    ''' </summary>
    Public WriteOnly Property Shape()
        Set(ByVal value)
            m_objShape = value
        End Set
    End Property

    ''' <summary>
    ''' Backs up the shape passed in, or the held shape when the argument is Nothing; with neither,
    ''' it returns without touching stored data.
    ''' </summary>
    Public Sub d(Optional ByVal objShape = Nothing)
        Try

            If objShape IsNot Nothing Then
                m_objShape = objShape
            End If

            If m_objShape Is Nothing Then
                Exit Sub
            End If

            Debug.Print("Backup of " & m_objShape.name)

            If m_objShape IsNot Nothing Then
                Debug.Print(m_objShape.name)

                ' Fresh lists and zero-length arrays make a repeated call replace the previous
                ' backup instead of appending to it; the append code reads .Length, so the arrays
                ' must not be left as Nothing.
                m_cArrayParam = New ArrayList
                m_cArrayBackupShapes = New ArrayList

                ReDim Preserve m_strExprParameters(-1)
                ReDim Preserve m_strExprPathProfile(-1)

                ' Groups recurse into their member shapes, compound shapes into their history
                ' shapes, and every other type is read directly for its own parameters and profile
                ' paths.
                If m_objShape.Type = DordaTra.EyeShapeTypes.triGroupShape Then
                    GetParamsInAssembly(m_objShape)
                ElseIf m_objShape.Type = DordaTra.EyeShapeTypes.triCompoundShape Then
                    ' A compound shape for which isShapeAMultiHole returns True keeps no
                    ' parameters or children, only its position data below.
                    If isShapeAMultiHole(m_objShape) = False Then
                        GetParamsInPart(m_objShape)
                    End If
                Else
                    GetParamsInIntlShape(m_objShape)
                End If

                ' Read from the first position component; if a step above throws, the catch skips
                ' these two calls.
                GetShapeExpressionLocks()
                GetShapeExpressionPositions()
            End If
        Catch ex As Exception
            ' The exception is only printed and not rethrown, so the caller cannot tell that the
            ' backup is partial.
            Debug.Print("Exception in backup " & m_objShape.name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes back whatever d captured. If a different shape is passed, the stored strings are
    ''' applied by position to that shape instead.
    ''' </summary>
    Public Sub RestoreParams(Optional ByVal objShape = Nothing)
        Try

            If objShape IsNot Nothing Then
                m_objShape = objShape
            End If

            If m_objShape Is Nothing Then
                Exit Sub
            End If

            Debug.Print("Restore of " & m_objShape.name)

            ' Any exception from the restore is swallowed by the empty catch, so a failed restore
            ' is silent.
            RestoreParameters(Me)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Restores cBK and, before it, all of its descendants depth-first. Each instance uses its own
    ''' stored arrays, read from index 0.
    ''' </summary>
    Private Sub RestoreParameters(ByVal cBK As BackupParams)
        Try

            If cBK.m_cArrayBackupShapes.Count > 0 Then

                ' Children come first, so a child's expressions are already in place when the
                ' parent's parameter and position expressions are set.
                For i As Integer = 0 To cBK.m_cArrayBackupShapes.Count - 1
                    Dim cB As BackupParams = cBK.m_cArrayBackupShapes(i)
                    RestoreParameters(cB)
                Next

            End If

            Debug.Print("Restoring Expression of " & cBK.m_objShape.name)

            Debug.Print("   ArrayExpressions " & cBK.m_strExprParameters.Length)
            Debug.Print("   ArrayProfile " & cBK.m_strExprPathProfile.Length)
            Debug.Print("   ArrayParams " & cBK.m_cArrayParam.Count)

            RestoreParamExpression(cBK.m_cArrayParam, cBK.m_strExprParameters)
            RestoreExpressionProfile(cBK.m_objShape, cBK.m_strExprPathProfile)

            ' The parameter and path data is used up by a restore; the position, lock and child
            ' data are kept, so a second restore without a new d has no parameter strings.
            cBK.m_cArrayParam.Clear()

            ReDim Preserve cBK.m_strExprParameters(-1)
            ReDim Preserve cBK.m_strExprPathProfile(-1)

            ' Positions are written before locks, because SetShapeExpressionPositions clears all
            ' three locks in order to write; the saved locks are put back only afterwards.
            SetShapeExpressionPositions(cBK.m_objShape, cBK.m_strExprPosX, cBK.m_strExprPosY, cBK.m_strExprPosZ)
            SetShapeExpressionLocks(cBK.m_objShape, cBK.m_bLockX, cBK.m_bLockY, cBK.m_bLockZ)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Backs up the first parameter component and then each group member that isShapeLinked lets
    ''' through, each one as a child BackupParams. It returns only this shape's own parameter count;
    ''' d ignores it.
    ''' </summary>
    Private Function GetParamsInAssembly(ByVal pShape) As Integer
        Dim pComponent
        Dim pShapes
        Dim pShape2
        Dim n As Integer
        Dim i As Integer
        ' Six slots, all Nothing. They hold the link collections of members already visited in
        ' this call; passed ByRef so isShapeLinked can grow the array.
        Dim pLinks(5)
        Dim Lindex As Long
        Lindex = 0

        If pShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
            pComponent = pShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1)
            If pComponent.NumberOfParameters > 0 Then
                n = pComponent.NumberOfParameters
                m_cArrayParam.Add(pComponent)
                BackupParamExpression(pComponent)
            End If
        End If

        If pShape.Components(DordaTra.EyeShapeComponentTypes.triGroup).Count > 0 Then
            pShapes = pShape.Components(DordaTra.EyeShapeComponentTypes.triGroup).Item(1).Shapes
            For i = 1 To pShapes.Count
                pShape2 = pShapes.Item(i)
                If isShapeLinked(pShape2, pLinks) = False Then
                    Dim cBK As New BackupParams(pShape2)
                    ' Recursion: the child runs its own d, so nested groups produce a tree of
                    ' backups.
                    cBK.d()
                    m_cArrayBackupShapes.Add(cBK)
                End If
            Next i

        End If
        GetParamsInAssembly = n
    End Function

    ''' <summary>
    ''' Same as the assembly case, but the children are the history shapes and are all backed up,
    ''' with no link check.
    ''' </summary>
    Private Function GetParamsInPart(ByVal pShape) As Integer
        Dim pComponent
        Dim pShapes
        Dim n As Integer
        Dim i As Integer
        Dim pShape2
        If pShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
            pComponent = pShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1)
            If pComponent.NumberOfParameters > 0 Then
                n = pComponent.NumberOfParameters
                m_cArrayParam.Add(pComponent)
                BackupParamExpression(pComponent)
            End If
        End If

        '// I tre componenti triGroup, triHistory e triPartShape della part sono patiti
        If pShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Count > 0 Then
            pShapes = pShape.Components(DordaTra.EyeShapeComponentTypes.triHistory).Item(1).Shapes
            For i = 1 To pShapes.Count
                pShape2 = pShapes.Item(i)

                Dim cBK As New BackupParams(pShape2)
                cBK.d()
                m_cArrayBackupShapes.Add(cBK)

            Next i

        End If
        GetParamsInPart = n
    End Function

    ''' <summary>
    ''' Collects parameters from the shape and from the profile shapes of its profile, path-sweep
    ''' and profile-group components, plus the curve expressions of one path per profile.
    ''' RestoreExpressionProfile repeats this traversal exactly. It returns the total number of
    ''' parameters seen.
    ''' </summary>
    Private Function GetParamsInIntlShape(ByVal objIntlShape) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer = 0
        Dim jParams

        If objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
            jParams = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1)
            n = n + jParams.NumberOfParameters
            m_cArrayParam.Add(jParams)
            BackupParamExpression(jParams)
        End If
        '// Profile And Path Associated n Generale Scalare
        If objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count > 0 Then

            For i = 1 To objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count
                Dim jProfile = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(i)
                Dim jProfileShape = jProfile.Profile
                If jProfileShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
                    jParams = jProfileShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1)
                    n = n + jParams.NumberOfParameters
                    m_cArrayParam.Add(jParams)
                    BackupParamExpression(jParams)
                End If

                Dim jPath = Nothing
                ' Keeps the first path that is not construction, infinite construction or
                ' reference geometry. Non-matching paths are reset to Nothing, so after the loop
                ' jPath is either that path or Nothing.
                For j = 1 To jProfileShape.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
                    jPath = jProfileShape.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(j)
                    If jPath.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry And jPath.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction And jPath.Construction <> DordaTra.EyeScalarBTypes.triReferencePath Then
                        Exit For
                    End If
                    jPath = Nothing
                Next j
                If jPath IsNot Nothing Then
                    BackupProfileExpression(jPath)
                End If

            Next i
        End If

        '// Profile And Path Associated n triPathSweep     
        If objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Count > 0 Then
            ' Parameters are taken from the profile of every path sweep.
            For i = 1 To objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Count
                Dim jPathSweep = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Item(i)
                Dim jProfileShape = jPathSweep.Profile
                If jProfileShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
                    jParams = jProfileShape.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1)
                    n = n + jParams.NumberOfParameters
                    m_cArrayParam.Add(jParams)
                    BackupParamExpression(jParams)
                End If
            Next i

            '//   Profile And Path Associated n triPathSweep     
            Dim jPathSweep2 = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Item(1)
            Dim jProfileShape2 = jPathSweep2.Profile
            Dim jPath2 = jProfileShape2.Components(DordaTra.EyeShapeComponentTypes.triPath).item(1)
            BackupProfileExpression(jPath2)
        End If

        '// Profile And Path Associated n Variational Porile
        Dim jProfilePrp = Nothing
        If objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfileGroup).Count > 0 Then
            Dim jProfileGroup = objIntlShape.Components(DordaTra.EyeShapeComponentTypes.triProfileGroup).Item(1)

            ' Only the first profile-group component is used, and each of its profile shapes gets
            ' the same parameter and path treatment as the profile loop above.
            For i = 1 To jProfileGroup.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Count
                Dim jProfileShape2 = jProfileGroup.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Item(i)

                If jProfileShape2.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0 Then
                    jParams = jProfileShape2.Components(DordaTra.EyeShapeComponentTypes.triParameters).Item(1)
                    n = n + jParams.NumberOfParameters
                    m_cArrayParam.Add(jParams)
                    BackupParamExpression(jParams)
                End If

                jProfilePrp = Nothing
                For j = 1 To jProfileShape2.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
                    jProfilePrp = jProfileShape2.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(j)
                    If jProfilePrp.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry And jProfilePrp.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction And jProfilePrp.Construction <> DordaTra.EyeScalarBTypes.triReferencePath Then
                        Exit For
                    End If
                    jProfilePrp = Nothing
                Next j

                If jProfilePrp IsNot Nothing Then
                    BackupProfileExpression(jProfilePrp)
                End If

            Next i
        End If
        GetParamsInIntlShape = n
    End Function

    ''' <summary>
    ''' Returns True when objShape's Name and SystemName match an item in a link collection already
    ''' stored in objLinks. Otherwise it stores the shape's own links in the first empty slot and
    ''' returns False. A shape with no links is never recorded and always returns False.
    ''' </summary>
    Private Function isShapeLinked(ByVal objShape As Object, ByRef objLinks() As Object) As Boolean
        Dim jLinks
        Dim j As Long
        Dim lLindex As Long
        lLindex = 0

        jLinks = objShape.Links(True)
        If Not jLinks Is Nothing Then
            If jLinks.Count > 0 Then

                ' The first Nothing slot ends the scan; on the first call slot 0 is empty, so the
                ' links go straight there.
                Do Until objLinks(lLindex) Is Nothing
                    For j = 1 To objLinks(lLindex).Count
                        If objLinks(lLindex).Item(j).Name = objShape.Name And objLinks(lLindex).Item(j).SystemName = objShape.SystemName Then
                            Return True
                        End If
                    Next j

                    lLindex = lLindex + 1
                    ' Keeps an empty slot ahead of the scan. With UBound 5, stepping to index 5
                    ' resizes the array to UBound 10 before slot 5 is read. The growth reaches the
                    ' caller's array through ByRef.
                    If lLindex >= UBound(objLinks) Then
                        ReDim Preserve objLinks(lLindex + 5)
                    End If
                Loop

                objLinks(lLindex) = jLinks
            End If
        End If
        Return False
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////
    '///  Parameters    
    '/////////////////////////////////////////////////////////////////////////////////////////////         
    Private Sub BackupParamExpression(ByVal pParamSC)
        Dim i As Long
        Dim j As Long
        Dim istr As String
        Dim jstr As String

        j = 0
        For i = 1 To pParamSC.NumberOfParameters
            ' GetParameterAt maps the position i to the identifier that the Parameter* properties
            ' take.
            j = pParamSC.GetParameterAt(i)
            istr = CStr(j) & "  "
            jstr = istr & pParamSC.ParameterName(j) & "  "
            jstr = jstr & pParamSC.ParameterValue(j) & "    "
            jstr = jstr & pParamSC.ParameterExpression(j)
            Debug.Print(jstr)
            ' Grows the array by exactly one: at Length 3, ReDim to upper bound 3 gives 4
            ' elements, and the new expression goes into index 3.
            ReDim Preserve m_strExprParameters(m_strExprParameters.Length)
            m_strExprParameters(m_strExprParameters.Length - 1) = pParamSC.ParameterExpression(j)
        Next
    End Sub

    ''' <summary>
    ''' Walks the components and their parameters in the backup order, with nExpr running across all
    ''' components. With a component of 2 parameters then one of 3, entries 0–1 go to the first and
    ''' 2–4 to the second. A changed parameter count shifts every later entry.
    ''' </summary>
    Private Sub RestoreParamExpression(ByVal cArrayParam As ArrayList, ByVal strExprParameters() As String)
        Dim i As Integer
        Dim j As Long
        Dim jParams
        j = 0
        Dim nExpr As Integer = 0
        Dim n As Integer = 0
        For i = 0 To cArrayParam.Count - 1
            jParams = cArrayParam(i)
            For n = 1 To jParams.NumberOfParameters
                j = jParams.GetParameterAt(n)
                ' An empty saved expression is skipped, so that parameter keeps its current
                ' expression.
                If strExprParameters(nExpr) <> "" Then
                    jParams.ParameterExpression(j) = strExprParameters(nExpr)
                End If
                nExpr = nExpr + 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends two strings per curve of objPath: the expressions of variables 1 and 2.
    ''' </summary>
    Private Sub BackupProfileExpression(ByVal objPath)
        Dim j As Integer
        Dim numberCurves As Integer
        numberCurves = objPath.Curves.Count

        For j = 1 To numberCurves
            ' Grows the array by two: at Length 4, ReDim to upper bound 5 gives 6 elements, and
            ' indices 4 and 5 receive the pair.
            ReDim Preserve m_strExprPathProfile(m_strExprPathProfile.Length + 1)
            m_strExprPathProfile(m_strExprPathProfile.Length - 2) = objPath.Variable(1, j).Expression.ToString
            m_strExprPathProfile(m_strExprPathProfile.Length - 1) = objPath.Variable(2, j).Expression.ToString
            Debug.Print(m_strExprPathProfile(m_strExprPathProfile.Length - 2) & "   " & m_strExprPathProfile(m_strExprPathProfile.Length - 1))

        Next
    End Sub

    ''' <summary>
    ''' Replays the GetParamsInIntlShape traversal over objShape. It passes one cursor n ByRef to
    ''' every RestorePathExpression call, so the flat array is consumed in the same order it was
    ''' filled.
    ''' </summary>
    Private Sub RestoreExpressionProfile(ByVal objShape As Object, ByVal strExprProfiles() As String)
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim objProfile
        Dim objProfileShape
        Dim jPath

        n = 0
        ' Shapes backed up through the group or history routes recorded no path strings; if they
        ' have none of these components, nothing here reads the array.
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count > 0 Then
            For i = 1 To objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Count
                objProfile = objShape.Components(DordaTra.EyeShapeComponentTypes.triProfile).Item(i)
                objProfileShape = objProfile.Profile

                jPath = Nothing
                For j = 1 To objProfileShape.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
                    jPath = objProfileShape.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(j)
                    If jPath.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry And jPath.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction And jPath.Construction <> DordaTra.EyeScalarBTypes.triReferencePath Then
                        Exit For
                    End If
                    jPath = Nothing
                Next j

                ' The path is chosen with the same filter used at backup.
                If jPath IsNot Nothing Then
                    RestorePathExpression(jPath, strExprProfiles, n)
                End If

            Next i
        End If

        '//   Profile And Path Associated n triPathSweep     
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Count > 0 Then
            ' Mirrors backup: the first path of the first sweep's profile, unfiltered.
            Dim jPathSweep2 = objShape.Components(DordaTra.EyeShapeComponentTypes.triPathSweep).Item(1)
            Dim jProfileShape2 = jPathSweep2.Profile
            Dim jPath2 = jProfileShape2.Components(DordaTra.EyeShapeComponentTypes.triPath).item(1)
            RestorePathExpression(jPath2, strExprProfiles, n)
        End If

        '// Profile And Path Associated n Variational Porile
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triProfileGroup).Count > 0 Then
            ' As in backup, only the first profile-group component is visited.
            Dim jProfileGroup = objShape.Components(DordaTra.EyeShapeComponentTypes.triProfileGroup).Item(1)
            For i = 1 To jProfileGroup.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Count
                objProfileShape = jProfileGroup.Shapes(DordaTra.EyeShapeTypes.triProfileShape).Item(i)

                jPath = Nothing
                For j = 1 To objProfileShape.Components(DordaTra.EyeShapeComponentTypes.triPath).Count
                    jPath = objProfileShape.Components(DordaTra.EyeShapeComponentTypes.triPath).Item(j)
                    If jPath.Construction <> DordaTra.EyeScalarBTypes.triConstructionGeometry And jPath.Construction <> DordaTra.EyeScalarBTypes.triInfiniteConstruction And jPath.Construction <> DordaTra.EyeScalarBTypes.triReferencePath Then
                        Exit For
                    End If
                    jPath = Nothing
                Next j

                If jPath IsNot Nothing Then
                    RestorePathExpression(jPath, strExprProfiles, n)
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Writes back the path's curve expressions from strExprProfiles, two entries per curve from n
    ''' on, in the order BackupProfileExpression wrote them; n ends after the last entry read.
    ''' </summary>
    Private Sub RestorePathExpression(ByVal objPath As Object, ByVal strExprProfiles() As String, ByRef n As Integer)
        Dim j As Integer
        For j = 1 To objPath.Curves.Count
            ' Empty entries are skipped, leaving that curve variable's current expression in
            ' place.
            If strExprProfiles(n) <> "" Then
                objPath.Variable(1, j).Expression = strExprProfiles(n)
            End If
            If strExprProfiles(n + 1) <> "" Then
                objPath.Variable(2, j).Expression = strExprProfiles(n + 1)
            End If
            n = n + 2
        Next
    End Sub

    ''' <summary>
    ''' Saves the lock state of X, Y and Z from the first position component, which the shape must
    ''' have.
    ''' </summary>
    Private Sub GetShapeExpressionLocks()
        Dim pComponent = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).item(1)
        m_bLockX = pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock
        m_bLockY = pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock
        m_bLockZ = pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock
    End Sub

    Private Sub SetShapeExpressionLocks(ByVal objShape As Object, ByVal bLockX As Boolean, ByVal bLockY As Boolean, ByVal bLockZ As Boolean)

        ' Uses the first position component, the same one GetShapeExpressionLocks read.
        Dim pComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).item(1)
        pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = bLockX
        pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock = bLockY
        pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock = bLockZ
    End Sub

    ''' <summary>
    ''' Saves the X, Y and Z position expressions from the first position component.
    ''' </summary>
    Private Sub GetShapeExpressionPositions()
        Dim pComponent = m_objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).item(1)
        m_strExprPosX = pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression
        m_strExprPosY = pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Expression
        m_strExprPosZ = pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Expression
    End Sub

    Private Sub SetShapeExpressionPositions(ByVal objShape As Object, ByVal strexprX As String, ByVal strexprY As String, ByVal strexprZ As String)

        Dim pComponent = objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).item(1)

        ' All three locks are released before writing, even for axes whose saved expression is
        ' empty. RestoreParameters reapplies the saved locks right after this call.
        pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = False
        pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock = False
        pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock = False
        ' Empty saved expressions leave the current one unchanged.
        If strexprX <> "" Then pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Expression = strexprX
        If strexprY <> "" Then pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Expression = strexprY
        If strexprZ <> "" Then pComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Expression = strexprZ
    End Sub

    ''' <summary>
    ''' Returns True only when the first variable component's name variable (index 1) equals one of
    ''' the two literal names; a shape with no variable component returns False.
    ''' </summary>
    Private Function IsAssemblyHW(ByVal objShape) As Boolean
        If objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim jVariable = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
            If jVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "Hardware Assembly" Or jVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "HWAssembly" Then
                Return True
            End If
        End If
        Return False
    End Function

End Class
