' Translates parameter references between the scene's backslash path form (Parent\, ShapeN\,
' Params\, Position\, Sizebox\) and a compact readable form, in which a bracketed dotted list of
' systemid values and shape numbers comes before a parameter name, as in [10.3]X or [.]H. The
' public functions split an expression on spaces, send each token through a private converter and
' rejoin the results. The Boolean they pass selects dimensional or positional handling. Relative
' levels are found by walking GetShapeParent up from the selected shape towards the cabinet
' assembly, and a compound shape in dimensional mode counts as one level deeper. The private
' converters catch exceptions and return the string as built so far.
Imports GARDENIAWireFrame
Imports DordaTra
Imports GARDENIASafeLib
Imports devDept.Geometry
Imports ICAOCommon

Module Parser

#Region "ConvertDimensionalExpressionToReadable"

    ''' <summary>
    ''' Converts a dimensional expression token by token and rejoins the tokens with single spaces,
    ''' so an empty input gives an empty string. Each token gets a leading space and spaces around
    ''' its parentheses before conversion, and that padding is collapsed again afterwards.
    ''' </summary>
    Public Function ConvertDimensionalExpressionToReadable(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strExpression As String) As String
        Dim strReturn As String = ""
        If strExpression <> "" Then
            Dim arrExpression() As String = strExpression.Split(New Char() {" "c})
            For ii = 0 To arrExpression.Length - 1
                ' The padding lets a reference glued to a parenthesis match the space-prefixed
                ' shortcuts in the worker: (Shape1\Params\H becomes "  ( Shape1\Params\H", the
                ' worker turns it into "  ( [.]H", and collapsing " ( " leaves " ([.]H".
                arrExpression(ii) = arrExpression(ii).Replace("(", " ( ")
                arrExpression(ii) = arrExpression(ii).Replace(")", " ) ")
                arrExpression(ii) = " " & arrExpression(ii)
                ' Example: the token Shape1\Params\H enters as " Shape1\Params\H" and comes back
                ' as [.]H, the readable self reference to the selected shape's H parameter.
                Dim tmpStr As String = ConvertExpressionStringToReadable(objCabinetAss, objSelShape, arrExpression(ii), False)
                tmpStr = tmpStr.Replace(" ( ", "(")
                tmpStr = tmpStr.Replace(" ) ", ")")
                strReturn = strReturn & " " & tmpStr
            Next
        End If
        Return strReturn.Trim
    End Function

    ''' <summary>
    ''' Same token loop as the dimensional version, with positional handling selected in the worker,
    ''' so compound shapes get no level adjustment.
    ''' </summary>
    Public Function ConvertPositionalExpressionToReadable(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strExpression As String) As String
        Dim strReturn As String = ""
        If strExpression <> "" Then
            Dim arrExpression() As String = strExpression.Split(New Char() {" "c})
            For ii = 0 To arrExpression.Length - 1
                arrExpression(ii) = arrExpression(ii).Replace("(", " ( ")
                arrExpression(ii) = arrExpression(ii).Replace(")", " ) ")
                arrExpression(ii) = " " & arrExpression(ii)
                ' Example: for a shape two levels below a cabinet whose systemid is 10,
                ' Parent\Parent\Shape3\Params\X enters as " Parent\Parent\Shape3\Params\X", the
                ' worker returns " [10.3]X", and the trimmed result is [10.3]X.
                Dim tmpStr As String = ConvertExpressionStringToReadable(objCabinetAss, objSelShape, arrExpression(ii), True)
                tmpStr = tmpStr.Replace(" ( ", "(")
                tmpStr = tmpStr.Replace(" ) ", ")")
                strReturn = strReturn & " " & tmpStr
            Next
        End If
        Return strReturn.Trim
    End Function

    ''' <summary>
    ''' Converts one space-prefixed token. It counts the token's Parent\ steps and compares them
    ''' with the selected shape's depth below the cabinet to build a dotted systemid prefix. It then
    ''' appends the ShapeN numbers found in the token and keeps only the final parameter name after
    ''' the bracket. Text before the first Parent\, such as the leading space or a padded
    ''' parenthesis, is put back in front of the bracket.
    ''' </summary>
    Private Function ConvertExpressionStringToReadable(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strExpression As String, ByVal bIsPositional As Boolean) As String
        Dim strReturn As String = strExpression
        Dim scUtils As New ICAOCommon.SceneUtils

        ' A bare Sizebox reference on the selected shape itself (compared trimmed and lower-cased)
        ' becomes an empty token, so it drops out of the joined expression.
        If strExpression.ToLower.Trim = "sizebox\length" Or strExpression.ToLower.Trim = "sizebox\width" Or strExpression.ToLower.Trim = "sizebox\height" Then
            Return ""
        End If

        Try
            If strExpression <> "" Then
                ' These replacements ignore case (CompareMethod.Text). The H, S and L shortcuts
                ' need the leading space added by the callers, so a Shape1\Params\H reached
                ' through Parent\ or ShapeN\ steps is not caught here and is handled by the
                ' general logic below.
                strReturn = Replace(strReturn, " Shape1\Params\H", "[.]H", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, " Shape1\Params\S", "[.]S", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, " Shape1\Params\L", "[.]L", 1, -1, CompareMethod.Text)
                ' OverDIMD parameters lose their Shape1\Params\ prefix wherever it appears, with
                ' or without a leading space.
                strReturn = Replace(strReturn, "Shape1\Params\OverDIMD1", "OverDIMD1", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Shape1\Params\OverDIMD2", "OverDIMD2", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Shape1\Params\OverDIMD3", "OverDIMD3", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Shape1\Params\OverDIMD4", "OverDIMD4", 1, -1, CompareMethod.Text)
                Dim objParent = objSelShape
                ' nRelativeDepth counts the parent steps from the selected shape to the cabinet: 1
                ' when the cabinet is the direct parent, 2 with one assembly in between. The loop
                ' exits only when objCabinetAss is reached, so the cabinet must be an ancestor of
                ' the selected shape.
                Dim nRelativeDepth As Integer = 1
                Do
                    objParent = scUtils.GetShapeParent(objParent)
                    If objParent Is objCabinetAss Then
                        Exit Do
                    End If
                    nRelativeDepth = nRelativeDepth + 1

                Loop
                Dim strStartPath As String = ""
                ' strStartPath keeps whatever comes before the first Parent\, so it can be
                ' restored in front of the bracket. This IndexOf is case-sensitive, unlike the
                ' Replace calls above.
                Dim indexOfParent As Integer = strReturn.IndexOf("Parent\")
                If indexOfParent > 0 Then
                    strStartPath = strReturn.Substring(0, indexOfParent)
                End If
                Dim parentCounter As Integer = 0
                Dim foundAt As Integer = 0
                Dim srcStart As Integer = 0
                Do
                    ' After this loop srcStart points just past the last Parent\. When the token
                    ' contains no Shape, this is the position where the tail is cut later.
                    foundAt = strReturn.IndexOf("Parent\", srcStart)
                    If foundAt >= 0 Then
                        srcStart = foundAt + "Parent\".Length
                        parentCounter = parentCounter + 1
                    Else
                        Exit Do
                    End If
                Loop

                ' In dimensional mode a compound shape discounts one Parent\ step.
                ' ConvertReadableStringToExpression adds the matching extra Parent\ in the other
                ' direction.
                If Not bIsPositional And objSelShape.type = EyeShapeTypes.triCompoundShape Then
                    parentCounter = parentCounter - 1
                End If

                Dim strSysPath As String = ""
                ' There are three outcomes. If the steps reach exactly the cabinet, the prefix is
                ' the cabinet systemid plus a dot. If they stop below it, the prefix is the dotted
                ' chain from the cabinet down to the ancestor reached. If the count is zero,
                ' negative or larger than the depth, the prefix stays empty.
                If parentCounter > 0 Then
                    If parentCounter = nRelativeDepth Then
                        strSysPath = objCabinetAss.systemid & "."
                    ElseIf parentCounter < nRelativeDepth Then
                        ' Example: selected -> A -> B -> cabinet gives nRelativeDepth 3. With
                        ' parentCounter 2 the first loop climbs to A, the second records B and
                        ' then the cabinet in arrID, and the reversed join produces cabinet.B with
                        ' a trailing dot.
                        objParent = objSelShape
                        For counter = 1 To parentCounter - 1
                            objParent = scUtils.GetShapeParent(objParent)
                        Next
                        Dim nSysIDCtr As Integer = 0
                        ' VB array bounds are inclusive, so arrID holds nRelativeDepth -
                        ' parentCounter + 1 entries, one for each pass of the following loop.
                        Dim arrID(nRelativeDepth - parentCounter) As String
                        For counter = parentCounter To nRelativeDepth
                            objParent = scUtils.GetShapeParent(objParent)
                            arrID(nSysIDCtr) = objParent.systemid
                            nSysIDCtr = nSysIDCtr + 1
                        Next
                        ' Reading arrID backwards puts the cabinet first. Empty systemid values
                        ' are skipped, so they do not produce doubled dots.
                        For innerCtr = arrID.Length - 1 To 0 Step -1
                            If arrID(innerCtr) <> "" Then
                                strSysPath = strSysPath & arrID(innerCtr) & "."
                            End If
                        Next
                    End If
                End If

                Dim strShapePath As String = ""
                ' Each ShapeN in the token contributes its number read with Val, so Shape12\ gives
                ' 12 and a Shape not followed by digits gives 0. This search starts again from
                ' position 0 and leaves srcStart just past the last Shape, which moves the later
                ' cut there. Contains and IndexOf are case-sensitive here.
                If strReturn.Contains("Shape") Then
                    Dim arrShapes(0) As String
                    foundAt = 0
                    srcStart = 0
                    Dim arrIndex As Integer = 0
                    Do
                        foundAt = strReturn.IndexOf("Shape", srcStart)
                        If foundAt >= 0 Then
                            srcStart = foundAt + "Shape".Length
                            ReDim Preserve arrShapes(arrIndex)
                            arrShapes(arrIndex) = Val(strReturn.Substring(srcStart)).ToString.Trim
                            arrIndex = arrIndex + 1
                        Else
                            Exit Do
                        End If
                    Loop

                    Dim iUBound As Integer = arrShapes.Length
                    ' When the parameter is exactly H, L or S, the last ShapeN number is dropped.
                    ' The lookahead rejects longer names that start with those letters. So
                    ' Parent\Shape2\Shape1\Params\H contributes only 2 to the path.
                    If System.Text.RegularExpressions.Regex.IsMatch(strReturn, "Params\\[HLS](?![A-Za-z0-9_])") Then
                        iUBound = iUBound - 1
                    End If
                    For ii = 0 To iUBound - 1
                        strShapePath = strShapePath & arrShapes(ii) & "."
                    Next
                    If strShapePath.EndsWith(".") Then
                        strShapePath = strShapePath.Substring(0, strShapePath.Length - 1)
                    End If
                End If

                ' With no shape numbers, the trailing dot of the systemid prefix is removed.
                ' Otherwise that dot separates the prefix from the shape numbers.
                If strShapePath = "" Then
                    If strSysPath.EndsWith(".") Then
                        strSysPath = strSysPath.Substring(0, strSysPath.Length - 1)
                    End If
                End If

                ' A bracket is added only when there is a prefix or at least one shape number. A
                ' token with neither gets no bracket and only has its tail cleaned up.
                Dim strreplace As String = strStartPath
                If strSysPath <> "" Or strShapePath <> "" Then
                    strreplace = strreplace & "[" & strSysPath & strShapePath & "]"
                End If
                ' The cut happens at srcStart, which is past the last Shape, or past the last
                ' Parent\ when there is no Shape. What remains, for example 3\Params\X, loses its
                ' Params\ and Position\ markers and then everything up to the first backslash
                ' still present, leaving X.
                strReturn = strReturn.Substring(srcStart)
                strReturn = Replace(strReturn, "Params\", "", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Position\", "", 1, -1, CompareMethod.Text)
                ' Sizebox dimensions get the readable names Larg, Prof and Alt, which
                ' ConvertReadableStringToExpression turns back into Params\Larg, Params\Prof and
                ' Params\Alt.
                strReturn = Replace(strReturn, "Sizebox\Length", "Larg", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Sizebox\Width", "Prof", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Sizebox\Height", "Alt", 1, -1, CompareMethod.Text)
                foundAt = strReturn.IndexOf("\", 0)
                If foundAt >= 0 Then
                    strReturn = strReturn.Substring(foundAt + 1)
                End If
                strReturn = strreplace & strReturn
                Return strReturn
            End If
        Catch ex As Exception

        End Try

        ' Reached when the token is empty or an exception was caught. In the second case the
        ' partly replaced string is returned.
        Return strReturn
    End Function
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Rewrites the path in place. The span from the first Parent\ to just past the last one
    ''' becomes '[' plus a systemid chain, chosen by how far the steps reach. The remaining markers
    ''' then become dots and a closing bracket, and the brackets are repaired and shortened.
    ''' </summary>
    Private Function ConvertExpressionStringToReadableOLD(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strExpression As String, ByVal bIsPositional As Boolean) As String
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        Dim strReturn As String = strExpression
        Dim scUtils As New ICAOCommon.SceneUtils

        If strExpression.ToLower.Trim = "sizebox\length" Or strExpression.ToLower.Trim = "sizebox\width" Or strExpression.ToLower.Trim = "sizebox\height" Then
            Return ""
        End If

        Try
            If strExpression <> "" Then
                Dim objParent = objSelShape
                Dim sysIDPath As String = ""
                ' sysIDPath becomes the dotted chain from the cabinet down to the selected shape.
                ' counter ends one above the number of parent steps, for example 3 when the
                ' cabinet is the grandparent.
                Dim systemID As String = objParent.systemid
                Dim counter As Integer = 1
                Do
                    objParent = scUtils.GetShapeParent(objParent)
                    systemID = objParent.systemid & "." & systemID
                    counter = counter + 1
                    If objParent Is objCabinetAss Then
                        sysIDPath = systemID
                        Exit Do
                    End If
                Loop

                Dim indexOfParent As Object = strReturn.IndexOf("Parent\")
                Dim strreplace As String = ""

                Dim foundAt As Integer = 0
                Dim srcStart As Integer = 0
                Dim parentCounter As Integer = 0
                If indexOfParent >= 0 Then
                    Do
                        foundAt = strReturn.IndexOf("Parent\", srcStart)
                        If foundAt >= 0 Then
                            srcStart = foundAt + "Parent\".Length
                            parentCounter = parentCounter + 1
                        Else
                            Exit Do
                        End If
                    Loop

                End If

                ' srcStart is above zero only when a Parent\ was found. Remove also deletes any
                ' text lying between the first and last Parent\.
                If srcStart > 0 Then
                    Dim bIsInnerShape As Boolean = False
                    If counter = parentCounter Then
                        strReturn = strReturn.Remove(indexOfParent, srcStart - indexOfParent)
                        strReturn = strReturn.Insert(indexOfParent, "[" & objCabinetAss.systemid)
                    Else
                        ' A Shape1\ directly after the Parent\ run is taken into the removed span,
                        ' up to its backslash, and the full chain down to the selected shape is
                        ' written in its place.
                        If strReturn.Substring(srcStart).StartsWith("Shape1\") Then
                            srcStart = srcStart + strReturn.Substring(srcStart).IndexOf("\")
                            strReturn = strReturn.Remove(indexOfParent, srcStart - indexOfParent)
                            strReturn = strReturn.Insert(indexOfParent, "[" & sysIDPath)
                        Else
                            objParent = objSelShape
                            For ii = 1 To parentCounter
                                objParent = scUtils.GetShapeParent(objParent)
                            Next
                            If objParent Is objCabinetAss Then
                                Dim cabinetSystemId As String = objCabinetAss.systemid
                                strreplace = "[" & cabinetSystemId
                                strReturn = strReturn.Remove(indexOfParent, srcStart - indexOfParent)
                                strReturn = strReturn.Insert(indexOfParent, strreplace)
                            Else
                                ' Builds the chain from just below the cabinet down to the
                                ' ancestor reached by the steps, then puts the cabinet id in front
                                ' of it.
                                Dim strTmp As String = objParent.systemid
                                Do
                                    objParent = scUtils.GetShapeParent(objParent)
                                    If objParent IsNot objCabinetAss Then
                                        strTmp = objParent.systemid & "." & strTmp
                                    Else
                                        Exit Do
                                    End If
                                Loop
                                strreplace = "[" & objCabinetAss.systemid & "." & strTmp
                                strReturn = strReturn.Remove(indexOfParent, srcStart - indexOfParent)
                                strReturn = strReturn.Insert(indexOfParent, strreplace)
                            End If
                        End If
                    End If
                End If

                strReturn = Replace(strReturn, "Sizebox\Length", "Larg", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Sizebox\Width", "Prof", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Sizebox\Height", "Alt", 1, -1, CompareMethod.Text)


                'ricomponiamo la stringa H

                strReturn = Replace(strReturn, "\Shape1\Params\H", "]H", 1, -1, CompareMethod.Text)
                'ricomponiamo la stringa S
                strReturn = Replace(strReturn, "\Shape1\Params\S", "]S", 1, -1, CompareMethod.Text)
                'ricomponiamo la stringa L
                strReturn = Replace(strReturn, "\Shape1\Params\L", "]L", 1, -1, CompareMethod.Text)

                ' Params\ and Position\ close the bracket and each Shape becomes a dot, so
                ' [10\Shape3\Params\X turns into [10\.3\]X, and dropping the backslashes gives
                ' [10.3]X.
                strReturn = Replace(strReturn, "Params\", "]", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Position\", "]", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Shape", ".", 1, -1, CompareMethod.Text)

                strReturn = strReturn.Replace("\", "")

                strReturn = strReturn.Replace("..", ".")
                ' This repair runs when either bracket is missing. A ']' is inserted after the
                ' digits and dots that follow '['. Then a '[' is inserted before the digits and
                ' dots that precede the first ']', or at position 0 when only digits and dots
                ' precede it. -100 marks that a '[' is already in place.
                If Not strReturn.Contains("[") Or Not strReturn.Contains("]") Then
                    Dim openBracketIndex As Integer = strReturn.IndexOf("[")
                    If openBracketIndex >= 0 Then
                        For ii = openBracketIndex + 1 To strReturn.Length - 1
                            If strReturn.Substring(ii, 1) <> "." And Not Char.IsNumber(CChar(strReturn.Substring(ii, 1))) Then
                                If strReturn.Substring(ii, 1) <> "]" Then
                                    strReturn = strReturn.Insert(ii, "]")
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    Dim itemStartIndex As Integer = -1
                    openBracketIndex = strReturn.IndexOf("]")
                    If openBracketIndex >= 0 Then
                        For ii = openBracketIndex - 1 To 0 Step -1
                            If strReturn.Substring(ii, 1) <> "." And Not Char.IsNumber(CChar(strReturn.Substring(ii, 1))) Then
                                If strReturn.Substring(ii, 1) <> "[" Then
                                    itemStartIndex = ii
                                Else
                                    itemStartIndex = -100
                                End If
                                Exit For
                            End If
                        Next
                        If itemStartIndex >= 0 Then
                            strReturn = strReturn.Insert(itemStartIndex + 1, "[")
                        ElseIf itemStartIndex <> -100 Then
                            strReturn = strReturn.Insert(0, "[")
                        End If

                    End If
                End If
                ' Final shortening: empty brackets disappear, and [1], [.1] and the selected
                ' shape's own full chain all become [.], the self reference.
                strReturn = strReturn.Replace("[]", "")
                strReturn = strReturn.Replace("[1]", "[.]")
                strReturn = strReturn.Replace("[.1]", "[.]")
                If strReturn.Contains("[" & sysIDPath & "]") Then
                    strReturn = strReturn.Replace("[" & sysIDPath & "]", "[.]")
                End If
            End If

        Catch ex As Exception

        End Try

        Return strReturn

    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Another conversion with the markers replaced first. Each Parent\ is then deleted and
    ''' counted, the ancestor that many levels up is found, and its chain from the cabinet is
    ''' inserted with '[' where the first Parent\ stood.
    ''' </summary>
    Private Function ConvertDimensionalStringToReadable(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strExpression As String, ByVal bIsPositional As Boolean) As String
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        Dim objParent As Object = objSelShape
        Dim strReturn As String = strExpression
        Dim scUtils As New ICAOCommon.SceneUtils
        If strExpression.ToLower.Trim = "sizebox\length" Or strExpression.ToLower.Trim = "sizebox\width" Or strExpression.ToLower.Trim = "sizebox\height" Then
            Return ""
        End If

        Try
            If strExpression <> "" Then

                strReturn = Replace(strReturn, "Sizebox\Length", "Larg", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Sizebox\Width", "Prof", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Sizebox\Height", "Alt", 1, -1, CompareMethod.Text)


                'ricomponiamo la stringa H
                strReturn = Replace(strReturn, "\Shape1\Params\H", "]H", 1, -1, CompareMethod.Text)
                'ricomponiamo la stringa S
                strReturn = Replace(strReturn, "\Shape1\Params\S", "]S", 1, -1, CompareMethod.Text)
                'ricomponiamo la stringa L
                strReturn = Replace(strReturn, "\Shape1\Params\L", "]L", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Params\", "]", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Position\", "]", 1, -1, CompareMethod.Text)
                strReturn = Replace(strReturn, "Shape", ".", 1, -1, CompareMethod.Text)

                'Verifchiamo su quanti livelli andare a cercare il valore
                Dim indexPar As Integer
                Dim StartPar As Integer
                Dim posPar As Integer = 0
                ' posPar starts at -1 for a compound shape in dimensional mode, so one Parent\ is
                ' discounted, as in the other converters.
                If Not bIsPositional Then
                    If objSelShape.type = EyeShapeTypes.triCompoundShape Then
                        posPar = -1
                    End If
                End If
                Dim strParentPath As String = ""
                ' strParentPath is the full chain from the cabinet down to the selected shape. It
                ' is used at the end to recognise a reference to the shape itself.
                Dim sysIDPath As String = objParent.systemid
                Do
                    objParent = scUtils.GetShapeParent(objParent)
                    sysIDPath = objParent.systemid & "." & sysIDPath
                    If objParent Is objCabinetAss Then
                        strParentPath = sysIDPath
                        Exit Do
                    End If

                Loop

                objParent = objSelShape
                Dim indexOfParent As Object = strReturn.IndexOf("Parent\")
                Dim StrLinkAss As String = ""
                If indexOfParent >= 0 Then
                    ' Each pass removes the first remaining Parent\, so the text after the run
                    ' ends up at indexOfParent. posPar then holds the step count, minus one for
                    ' compound shapes. A count of zero or less inserts nothing.
                    Do
                        StartPar = strReturn.IndexOf("Parent\")
                        If StartPar >= 0 Then
                            indexPar = StartPar + "Parent\".Length
                            Dim itmp As Object = strReturn.Substring(StartPar, indexPar - StartPar)
                            strReturn = strReturn.Remove(StartPar, indexPar - StartPar)
                            posPar = posPar + 1
                        End If
                    Loop While StartPar >= 0
                    If posPar > 0 Then
                        For ii = 1 To posPar
                            objParent = scUtils.GetShapeParent(objParent)
                        Next
                        'verifichiamo se ci sono shape interne e in caso di si tentiamo il recopero del valore
                        If Not objParent Is objCabinetAss Then
                            Dim strTmp As String = objParent.systemid
                            Do
                                objParent = scUtils.GetShapeParent(objParent)
                                If objParent IsNot objCabinetAss Then
                                    strTmp = objParent.systemid & "." & strTmp
                                Else
                                    Exit Do
                                End If

                            Loop
                            ' Example: steps ending at B in selected -> A -> B -> cabinet(10),
                            ' with B's systemid 4, insert [10.4. A ']' follows unless a dot comes
                            ' next, in which case shape numbers continue the chain.
                            StrLinkAss = "[" & objCabinetAss.systemid & "." & strTmp
                            strReturn = strReturn.Insert(indexOfParent, StrLinkAss)
                            If strReturn.Substring(indexOfParent + StrLinkAss.Length, 1) <> "." Then
                                strReturn = strReturn.Insert(indexOfParent + StrLinkAss.Length, "]")
                            End If
                        Else
                            Dim systemId As String = objCabinetAss.systemid
                            StrLinkAss = "[" & systemId
                            strReturn = strReturn.Insert(indexOfParent, StrLinkAss)
                            If strReturn.Substring(indexOfParent + StrLinkAss.Length, 1) <> "." Then
                                strReturn = strReturn.Insert(indexOfParent + StrLinkAss.Length, "]")
                                strReturn = strReturn.Replace("]]", "]")
                            End If
                        End If

                    End If

                End If

                strReturn = strReturn.Replace("\", "")


                ' Same bracket repair as in the variant above, except that a character counts as
                ' part of the numeric run when Val of that character is non-zero.
                If Not strReturn.Contains("[") Or Not strReturn.Contains("]") Then
                    Dim openBracketIndex As Integer = strReturn.IndexOf("[")
                    If openBracketIndex >= 0 Then
                        For ii = openBracketIndex + 1 To strReturn.Length - 1
                            If strReturn.Substring(ii, 1) <> "." And Val(strReturn.Substring(ii, 1)) = 0 Then
                                If strReturn.Substring(ii, 1) <> "]" Then
                                    strReturn = strReturn.Insert(ii, "]")
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    Dim itemStartIndex As Integer = -1
                    openBracketIndex = strReturn.IndexOf("]")
                    If openBracketIndex >= 0 Then
                        For ii = openBracketIndex - 1 To 0 Step -1
                            If strReturn.Substring(ii, 1) <> "." And Val(strReturn.Substring(ii, 1)) = 0 Then
                                If strReturn.Substring(ii, 1) <> "[" Then
                                    itemStartIndex = ii
                                Else
                                    itemStartIndex = -100
                                End If
                                Exit For
                            End If
                        Next
                        If itemStartIndex >= 0 Then
                            strReturn = strReturn.Insert(itemStartIndex + 1, "[")
                        ElseIf itemStartIndex <> -100 Then
                            strReturn = strReturn.Insert(0, "[")
                        End If

                    End If
                End If

                ' A Shape directly after the inserted bracket was turned into a dot. This removes
                ' that dot so the chain does not start with one.
                strReturn = strReturn.Replace("[.", "[")
                strReturn = strReturn.Replace("[]", "")

                strReturn = strReturn.Replace("[1]", "[.]")
                If strReturn.Contains("[" & strParentPath & "]") Then
                    strReturn = strReturn.Replace("[" & strParentPath & "]", "[.]")
                End If
            End If

        Catch ex As Exception

        End Try

        Return strReturn

    End Function
#End Region

#Region "ConvertReadableToDimensionalExpression"
    ''' <summary>
    ''' Reverse direction for dimensional expressions: each space-separated token is converted on
    ''' its own and the results are rejoined. No parenthesis padding is added, so a parenthesis
    ''' stays attached to its token and acts as a delimiter in the worker.
    ''' </summary>
    Public Function ConvertReadableToDimensionalExpression(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strReadable As String) As String
        Dim strReturn As String = ""
        If strReadable <> "" Then
            Dim arrReadable() As String = strReadable.Split(New Char() {" "c})
            For ii = 0 To arrReadable.Length - 1
                strReturn = strReturn & " " & ConvertReadableStringToExpression(objCabinetAss, objSelShape, arrReadable(ii), False)
            Next
        End If
        Return strReturn.Trim
    End Function

    Public Function ConvertReadableToPositionalExpression(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strReadable As String) As String
        Dim strReturn As String = ""
        If strReadable <> "" Then
            Dim arrReadable() As String = strReadable.Split(New Char() {" "c})
            For ii = 0 To arrReadable.Length - 1
                strReturn = strReturn & " " & ConvertReadableStringToExpression(objCabinetAss, objSelShape, arrReadable(ii), True)
            Next
        End If
        Return strReturn.Trim
    End Function
    ''' <summary>
    ''' Converts the first bracketed reference in a token. The dotted list inside the brackets is
    ''' compared with the selected shape's chain to decide how many Parent\ steps to write, and the
    ''' entries that differ become ShapeN\ steps. The name after ']' selects the Params\, Position\
    ''' or Shape1\Params\ ending. Text before '[' and from the first delimiter after the name onward
    ''' is kept.
    ''' </summary>
    Private Function ConvertReadableStringToExpression(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strExpression As String, ByVal bIsPositional As Boolean) As String
        Dim strReturn As String = strExpression
        Dim scUtils As New ICAOCommon.SceneUtils
        Try
            If strExpression <> "" Then
                Dim lngFollowingIndex As Integer = 0
                Dim indexOfClosedSquareBracket As Integer = 0
                Dim indexOfOpenSquareBracket As Integer = 0
                Dim strSysPath As String = ""
                Dim strStringEnclosedInSquareBracket As String = ""
                Dim StartIndexOfSquareBracket As Integer = -1
                'get String between square Brackets
                Dim openBracketPos As Integer = strReturn.IndexOf("[")
                If openBracketPos >= 0 Then
                    ' The index is relative to the text after '[', so it is also the length of the
                    ' enclosed text.
                    StartIndexOfSquareBracket = strReturn.Substring(openBracketPos + 1).IndexOf("]")
                    If StartIndexOfSquareBracket >= 0 Then
                        strStringEnclosedInSquareBracket = strReturn.Substring(openBracketPos + 1, StartIndexOfSquareBracket)


                        ' [.] is the self reference produced by the readable converters. It leaves
                        ' the prefix empty and lets the name-specific branches below supply the
                        ' whole path.
                        If strStringEnclosedInSquareBracket = "." Then
                            strSysPath = ""
                        Else
                            strStringEnclosedInSquareBracket = strStringEnclosedInSquareBracket.Replace("[", "")
                            strStringEnclosedInSquareBracket = strStringEnclosedInSquareBracket.Replace("]", "")
                            Dim arrSelPath() As String = strStringEnclosedInSquareBracket.Split(New Char() {"."c})
                            If Not bIsPositional And objSelShape.type = EyeShapeTypes.triCompoundShape Then
                                strSysPath = "Parent\"
                            End If

                            Dim strcabinetSysID As String = GetShapeSystemReadableID(objCabinetAss)
                            Dim relativeLevel As Integer = 1
                            ' shapeSysID is the chain from the cabinet down to the selected shape,
                            ' for example 10.4.7. relativeLevel becomes the length of the leading
                            ' run of matching entries, but never less than 1, because it starts at
                            ' 1 even when the first entry differs.
                            Dim shapeSysID As String = GetShapeSystemReadableIDUntilCabinet(objSelShape, objCabinetAss)
                            Dim arrSystemId() As String = shapeSysID.Split(New Char() {"."c})
                            For ii = 0 To arrSystemId.Length - 1
                                If ii < arrSelPath.Length Then
                                    If arrSelPath(ii) = arrSystemId(ii) Then
                                        relativeLevel = ii + 1
                                    Else
                                        Exit For
                                    End If
                                Else
                                    Exit For
                                End If
                            Next
                            ' Example: chain 10.4.7 and bracket 10.5 match on one entry, so two
                            ' Parent\ steps climb from 7 to the cabinet and Shape5\ goes down to
                            ' the target, giving Parent\Parent\Shape5\.
                            For ii = relativeLevel To arrSystemId.Length - 1
                                strSysPath = strSysPath & "Parent\"
                            Next
                            If arrSelPath.Length > 0 Then
                                For ii = relativeLevel To arrSelPath.Length - 1
                                    strSysPath = strSysPath & "Shape" & arrSelPath(ii).Trim & "\"
                                Next

                            End If
                            ' A bracket naming the selected shape's own full chain is replaced by
                            ' a fixed route. It has two Parent\ steps (one in positional mode)
                            ' followed by Shape and the shape's own systemid, and it also drops
                            ' the compound prefix.
                            If strStringEnclosedInSquareBracket = shapeSysID Then
                                strSysPath = "Parent\Parent\Shape" & arrSystemId(arrSystemId.Length - 1) & "\"
                                If bIsPositional Then
                                    strSysPath = "Parent\Shape" & arrSystemId(arrSystemId.Length - 1) & "\"
                                End If
                            End If
                        End If
                        ' Characters that end the parameter name after ']'.
                        Dim strTmp As String = " -+/()*"

                        indexOfClosedSquareBracket = strReturn.IndexOf("]")


                        If indexOfClosedSquareBracket > 0 Then
                            ' The span replaced later runs from the '[' before the first ']' up to
                            ' the first delimiter after the name, or to the end of the token.
                            Dim indexOfOpenBracket As Object = strReturn.LastIndexOf("[", indexOfClosedSquareBracket)
                            indexOfClosedSquareBracket = strReturn.IndexOf("]")
                            lngFollowingIndex = indexOfClosedSquareBracket + "]".Length

                            Dim strParamPosName As String

                            Dim EndPos As Integer = -1
                            For ii = lngFollowingIndex To strReturn.Length - 1
                                If strTmp.Contains(strReturn.Substring(ii, 1)) Then
                                    EndPos = ii
                                    Exit For
                                End If
                            Next
                            If EndPos < 0 Then
                                strParamPosName = strReturn.Substring(lngFollowingIndex).Trim
                                EndPos = strReturn.Length
                            Else

                                strParamPosName = strReturn.Substring(lngFollowingIndex, EndPos - lngFollowingIndex).Trim
                            End If
                            ' Names are upper-cased before matching. Every branch that writes the
                            ' name back (X, Y, Z, H, L, S, OverDIMD and other parameters)
                            ' therefore writes it in upper case.
                            strParamPosName = strParamPosName.ToUpper
                            If strParamPosName = "ALT" Then
                                strSysPath = strSysPath & "Params\Alt"
                            ElseIf strParamPosName = "PROF" Then
                                strSysPath = strSysPath & "Params\Prof"
                            ElseIf strParamPosName = "LARG" Then
                                strSysPath = strSysPath & "Params\Larg"
                            ElseIf strParamPosName = "X" Or strParamPosName = "Y" Or strParamPosName = "Z" Then
                                strSysPath = strSysPath & "Position\" & strParamPosName
                                If strStringEnclosedInSquareBracket = "." Then
                                    strSysPath = "Parent\Parent\Shape1\Position\" & strParamPosName
                                End If
                            ElseIf strParamPosName = "H" Or strParamPosName = "L" Or strParamPosName = "S" Then
                                strSysPath = strSysPath & "Shape1\Params\" & strParamPosName
                                If strStringEnclosedInSquareBracket = "." Then
                                    If Not bIsPositional Then
                                        strSysPath = strParamPosName
                                    End If
                                End If
                            ElseIf strParamPosName = "OVERDIMD1" Or strParamPosName = "OVERDIMD2" Or strParamPosName = "OVERDIMD3" Or strParamPosName = "OVERDIMD4" Then
                                strSysPath = "Shape1\Params\" & strParamPosName
                                If Not bIsPositional Then
                                    strSysPath = strParamPosName
                                End If
                            Else
                                ' Any other name is written as a parameter of the target shape.
                                ' [.] maps it to a fixed path two levels up into Shape1.
                                strSysPath = strSysPath & "Params\" & strParamPosName
                                If strStringEnclosedInSquareBracket = "." Then
                                    strSysPath = "Parent\Parent\Shape1\Params\" & strParamPosName
                                End If
                            End If

                            ' Example: [10.5]Larg) with chain 10.4.7 becomes
                            ' Parent\Parent\Shape5\Params\Larg), and the ')' is kept because it is
                            ' the delimiter.
                            strReturn = strReturn.Remove(indexOfOpenBracket, EndPos - indexOfOpenBracket)
                            strReturn = strReturn.Insert(indexOfOpenBracket, strSysPath)

                        End If

                    End If
                Else
                    ' Tokens without brackets change only in positional mode, where OverDIMD names
                    ' get back their Shape1\Params\ prefix. These matches are case-sensitive.
                    If bIsPositional Then

                        If strReturn.Contains("OverDIMD1") Then
                            strReturn = strReturn.Replace("OverDIMD1", "Shape1\Params\OverDIMD1")
                        End If
                        If strReturn.Contains("OverDIMD2") Then
                            strReturn = strReturn.Replace("OverDIMD2", "Shape1\Params\OverDIMD2")
                        End If
                        If strReturn.Contains("OverDIMD3") Then
                            strReturn = strReturn.Replace("OverDIMD3", "Shape1\Params\OverDIMD3")
                        End If
                        If strReturn.Contains("OverDIMD4") Then
                            strReturn = strReturn.Replace("OverDIMD4", "Shape1\Params\OverDIMD4")
                        End If

                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Builds a Parent\ and ShapeN\ prefix from the last '[' in a readable string. The integer
    ''' before the first dot names an ancestor systemid to climb to, and each later dot-separated
    ''' number adds a ShapeN\ step. The result is empty when there is no '[' or when a climb reaches
    ''' 100 levels.
    ''' </summary>
    Private Function calcSysPathOfShape(ByVal objCabinetAss As Object, ByVal objSelShape As Object, ByVal strReadable As String, ByVal bIsPositional As Boolean) As String
        Dim strReturn As String = ""
        Dim scUtils As New ICAOCommon.SceneUtils
        Dim objOutermostParent As Object
        objOutermostParent = objSelShape
        Dim nRelativeLev As Integer
        Try
            Dim startOfBracket As Integer = -1
            For ii = strReadable.Length - 1 To 0 Step -1
                If strReadable.Substring(ii, 1) = "[" Then
                    startOfBracket = ii
                    Exit For
                End If
            Next

            If startOfBracket >= 0 Then

                ' A compound shape starts the level count at 1, so its paths carry one extra
                ' Parent\. Otherwise the count starts at the Integer default of 0.
                If objSelShape.type = EyeShapeTypes.triCompoundShape Then
                    nRelativeLev = 1
                End If
                Dim substr As String = strReadable.Substring(startOfBracket)
                ' A string ending in [. refers to the selected shape and returns at once: Parent\
                ' plus its systemname in dimensional mode, or its path system name from Utils in
                ' positional mode.
                If substr.Trim = "[." Then
                    If Not bIsPositional Then
                        strReturn = "Parent\" & objSelShape.systemname & "\"
                    Else
                        strReturn = "Parent\" & Utils.GetShapePathSystemName(objSelShape) & "\"
                    End If
                    Return strReturn
                End If
                ' Val reads the number after '[' including any decimal part, for example 10.5 from
                ' [10.5.2, and Int truncates it to the ancestor systemid 10.
                Dim Findlev As Integer = CInt(Int(Val(substr.Substring(1))))
                Dim strShapeLevelPart As String = ""
                ' Climbs until an ancestor's systemid equals Findlev. Any exception during the
                ' climb sets the count to -1 and ends it.
                Do
                    Try
                        objOutermostParent = scUtils.GetShapeParent(objOutermostParent)
                        nRelativeLev = nRelativeLev + 1
                        If objOutermostParent.systemid = Findlev Then
                            Exit Do
                        End If
                    Catch ex As Exception
                        nRelativeLev = -1
                        Exit Do
                    End Try
                Loop While nRelativeLev <> 100
                ' When the climb failed, Findlev is treated as a shape number under the cabinet.
                ' The count becomes the number of steps up to the cabinet, and ShapeFindlev\ is
                ' added after them.
                If nRelativeLev < 0 Then
                    strShapeLevelPart = "Shape" & Findlev & "\"
                    nRelativeLev = 0
                    If objSelShape.type = EyeShapeTypes.triCompoundShape Then
                        nRelativeLev = 1
                    End If
                    objOutermostParent = objSelShape
                    Do
                        objOutermostParent = scUtils.GetShapeParent(objOutermostParent)
                        nRelativeLev = nRelativeLev + 1
                        If objOutermostParent Is objCabinetAss Then
                            Exit Do
                        End If

                    Loop While nRelativeLev <> 100

                End If
                If nRelativeLev = 100 Then
                    Return ""
                End If

                Dim strParentpart As String = ""
                ' Example: a non-compound shape whose parent has systemid 10, with readable
                ' [10.5.2, gives one Parent\ and then Shape5\ and Shape2\ from the dot loop:
                ' Parent\Shape5\Shape2\.
                For ii = 1 To nRelativeLev
                    strParentpart = strParentpart & "Parent\"
                Next
                strReturn = strParentpart & strShapeLevelPart

                Dim indexOfShape As Integer
                ' Each dot after the bracket contributes the integer that follows it. The loop
                ' ends when no further dot is found.
                Do
                    indexOfShape = strReadable.IndexOf(".", startOfBracket)
                    If indexOfShape >= 0 Then
                        Dim readableShapeIndex As Integer = CInt(Int(Val(strReadable.Substring(indexOfShape + 1))))
                        strReturn = strReturn & "Shape" & readableShapeIndex & "\"
                        startOfBracket = indexOfShape + 1
                    End If

                Loop While indexOfShape > 0


            End If

        Catch ex As Exception

        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the dotted systemid chain from the topmost ancestor with a positive systemid down to
    ''' objShape, for example 10.4.7. The climb stops at a missing parent or at one whose systemid
    ''' is zero or negative, and that parent is left out.
    ''' </summary>
    Private Function GetShapeSystemReadableID(ByVal objShape As Object) As String
        Dim strReturn As String = ""
        Dim parentShape = objShape
        Dim scUtils As New SceneUtils
        strReturn = objShape.systemid
        Try
            Do
                parentShape = scUtils.GetShapeParent(parentShape)
                If parentShape IsNot Nothing Then
                    If parentShape.systemid > 0 Then
                        strReturn = parentShape.systemid & "." & strReturn
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If


            Loop While parentShape IsNot Nothing
        Catch ex As Exception

        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the same chain, but the climb also stops right after the cabinet is prepended, so for
    ''' a shape under objCabinet the result starts with the cabinet's systemid.
    ''' ConvertReadableStringToExpression compares bracket contents against this chain.
    ''' </summary>
    Private Function GetShapeSystemReadableIDUntilCabinet(ByVal objShape As Object, ByVal objCabinet As Object) As String
        Dim strReturn As String = ""
        Dim parentShape = objShape
        Dim scUtils As New SceneUtils
        strReturn = objShape.systemid
        Try
            Do
                parentShape = scUtils.GetShapeParent(parentShape)
                If parentShape IsNot Nothing Then
                    If parentShape.systemid > 0 Then
                        strReturn = parentShape.systemid & "." & strReturn
                        If parentShape Is objCabinet Then
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If


            Loop While parentShape IsNot Nothing
        Catch ex As Exception

        End Try

        Return strReturn
    End Function
#End Region

End Module
