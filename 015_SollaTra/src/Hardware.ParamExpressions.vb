Option Strict Off
Option Explicit On

Imports System.Linq

Imports System.Windows.Forms
Imports GARDENIAConst


Imports DordaTra
Imports System
Imports System.Runtime.InteropServices

Partial Public Class Hardware


    ''' <summary>
    ''' Sets the expression of the triad's second parameter, the Y position. It returns False and
    ''' changes nothing when no element is bound, when the element has no triParameters component,
    ''' or when that parameter is missing. An empty strY clears the expression and returns True
    ''' without a read-back. Any other strY is applied and read back. If the read-back is empty, the
    ''' previous expression is written back and False is returned. The parameter is cleared before
    ''' strY is written. If strY does not take, the read-back then finds an empty expression rather
    ''' than the old one, so the check can tell a rejected expression from an accepted one.
    ''' </summary>
    Public Function SetParamExpression_Y(ByVal strY As String) As Boolean


        ' CAPITOLO: SetParamExpression_Y
        ' DESCRIZIONE: si utilizza la funzione SetParamExpression_Y(strY)
        ' per impostare le espressioni dell'asse Y del triade.
        ' PARAMETRI (Argomenti):
        ' strY = espressione Y del triade.
        ' VALORE DI RITORNO:
        ' se l'operazione riesce allora
        ' si ritorna TRUE.
        ' Altrimenti si ritorna FALSE.
        ' per esempio "L-1"

        ' SI CONTROLLA CHE m_objAssElements SIA INIZIALIZZATO


        If (m_objAssElements Is Nothing) Then
            ' The function result is still its default here, so the caller gets False.
            Exit Function

            ' SI CONTROLLA CHE m_objAssElements abbia un componente triade


        End If
        ' SI CONTROLLA CHE m_objAssElements abbia un componente triade

        If (m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0) Then

            ' DICHIARAZIONE VARIABILI


            Dim oTriade As Object
            Dim nParamIndex As Long
            ' Holds the expression in place before the change, so it can be restored if strY does
            ' not take.
            Dim strOldExpX As String


            ' SI INIZIALIZZA LA VARIABILE oTriade

            oTriade = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)


            ' SI INIZIALIZZA LA VARIABILE nParamIndex CON IL PARAMETRO 2 DEL COMPONENTE 1 DEL COMPONENTE
            ' m_objAssElements.Components(triParameters).Items(nParamIndex).

            nParamIndex = oTriade.GetParameterAt(2)


            ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE

            If (oTriade.HasParameter(nParamIndex) = True) Then


                ' SI CONTROLLA SE L'ESPRESSIONE Y DEL TRIADE E' QUELLA PASSATA(strY) ALLORA SI
                ' IMPOSTA strY PER QUESTO PARAMETRO DEL TRIADE.


                If (strY = "") Then


                    ' SI IMPOSTA strY COME IL NUOVO VALORE DELL'ESPRESSIONE PER QUESTO PARAMETRO
                    ' DEL TRIADE.

                    oTriade.ParameterExpression(nParamIndex) = strY


                    ' SI RITORNA TRUE PER INDICARE CHE L'OPERAZIONE E' RIUSCITA.

                    SetParamExpression_Y = True

                Else

                    ' SI PRENDE L'ESPRESSIONE ASSOCIATA A QUESTO PARAMETRO DEL TRIADE.

                    strOldExpX = oTriade.ParameterExpression(nParamIndex)


                    ' SI PULISCE L'ESPRESSIONE ASSOCIATA ATTUALMENTE A QUESTO PARAMETRO DEL TRIADE.

                    oTriade.ParameterExpression(nParamIndex) = ""


                    ' SI IMPOSTA strY COME IL NUOVO VALORE DELL'ESPRESSIONE PER QUESTO PARAMETRO
                    ' DEL TRIADE.

                    oTriade.ParameterExpression(nParamIndex) = strY


                    ' SI PRENDE L'ESPRESSIONE ASSOCIATA A QUESTO PARAMETRO

                    If (oTriade.ParameterExpression(nParamIndex) <> "") Then

                        ' SI RITORNA TRUE PER INDICARE CHE L'OPERAZIONE E' RIUSCITA.

                        SetParamExpression_Y = True

                    Else


                        ' SI RIPRISTINA L'ESPRESSIONE PRECEDENTE DI QUESTO PARAMETRO DEL TRIADE.

                        oTriade.ParameterExpression(nParamIndex) = strOldExpX


                        ' SI RITORNA FALSE PER INDICARE CHE L'OPERAZIONE NON E' RIUSCITA.

                        SetParamExpression_Y = False

                    End If
                End If


                ' END IF SI CONTROLLA SE L'ESPRESSIONE Y DEL TRIADE E' QUELLA PASSATA(strY) ALLORA SI
                ' IMPOSTA strY PER QUESTO PARAMETRO DEL TRIADE.


            End If
        End If


        ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE


        ' END IF SI CONTROLLA CHE m_objAssElements abbia un componente triade


    End Function
    ''' <summary>
    ''' Same rules as SetParamExpression_Y, applied to the third parameter, the Z position. It
    ''' returns False with nothing changed when no triad parameter is available, returns True for an
    ''' empty strZ, and restores the old expression and returns False when strZ does not take.
    ''' </summary>
    Public Function SetParamExpression_Z(ByVal strZ As String) As Boolean


        ' CAPITOLO: SetParamExpression_Z
        ' DESCRIZIONE: si utilizza la funzione SetParamExpression_Z(strZ)
        ' per impostare le espressioni dell'asse Z del triade.
        ' PARAMETRI (Argomenti):
        ' strZ = espressione Z del triade.
        ' VALORE DI RITORNO:
        ' se l'operazione riesce allora
        ' si ritorna TRUE.
        ' Altrimenti si ritorna FALSE.
        ' per esempio "L-1"

        ' SI CONTROLLA CHE m_objAssElements SIA INIZIALIZZATO


        If (m_objAssElements Is Nothing) Then
            ' The function result is still its default here, so the caller gets False.
            Exit Function

            ' SI CONTROLLA CHE m_objAssElements abbia un componente triade


        End If
        ' SI CONTROLLA CHE m_objAssElements abbia un componente triade

        If (m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0) Then

            ' DICHIARAZIONE VARIABILI


            Dim oTriade As Object
            Dim nParamIndex As Long
            ' Holds the expression in place before the change, so it can be restored if strZ does
            ' not take.
            Dim strOldExpZ As String


            ' SI INIZIALIZZA LA VARIABILE oTriade

            oTriade = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)


            ' SI INIZIALIZZA LA VARIABILE nParamIndex CON IL PARAMETRO 3 DEL COMPONENTE 1 DEL COMPONENTE
            ' m_objAssElements.Components(triParameters).Items(nParamIndex).

            nParamIndex = oTriade.GetParameterAt(3)


            ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE

            If (oTriade.HasParameter(nParamIndex) = True) Then


                ' SI CONTROLLA SE L'ESPRESSIONE Z DEL TRIADE E' QUELLA PASSATA(strZ) ALLORA SI
                ' IMPOSTA strZ PER QUESTO PARAMETRO DEL TRIADE.


                If (strZ = "") Then


                    ' SI IMPOSTA strZ COME IL NUOVO VALORE DELL'ESPRESSIONE PER QUESTO PARAMETRO
                    ' DEL TRIADE.

                    oTriade.ParameterExpression(nParamIndex) = strZ


                    ' SI RITORNA TRUE PER INDICARE CHE L'OPERAZIONE E' RIUSCITA.

                    SetParamExpression_Z = True

                Else

                    ' SI PRENDE L'ESPRESSIONE ASSOCIATA A QUESTO PARAMETRO DEL TRIADE.

                    strOldExpZ = oTriade.ParameterExpression(nParamIndex)


                    ' SI PULISCE L'ESPRESSIONE ASSOCIATA ATTUALMENTE A QUESTO PARAMETRO DEL TRIADE.

                    oTriade.ParameterExpression(nParamIndex) = ""


                    ' SI IMPOSTA strZ COME IL NUOVO VALORE DELL'ESPRESSIONE PER QUESTO PARAMETRO
                    ' DEL TRIADE.

                    oTriade.ParameterExpression(nParamIndex) = strZ


                    ' SI PRENDE L'ESPRESSIONE ASSOCIATA A QUESTO PARAMETRO

                    If (oTriade.ParameterExpression(nParamIndex) <> "") Then

                        ' SI RITORNA TRUE PER INDICARE CHE L'OPERAZIONE E' RIUSCITA.

                        SetParamExpression_Z = True

                    Else


                        ' SI RIPRISTINA L'ESPRESSIONE PRECEDENTE DI QUESTO PARAMETRO DEL TRIADE.

                        oTriade.ParameterExpression(nParamIndex) = strOldExpZ


                        ' SI RITORNA FALSE PER INDICARE CHE L'OPERAZIONE NON E' RIUSCITA.

                        SetParamExpression_Z = False

                    End If
                End If


                ' END IF SI CONTROLLA SE L'ESPRESSIONE Z DEL TRIADE E' QUELLA PASSATA(strZ) ALLORA SI
                ' IMPOSTA strZ PER QUESTO PARAMETRO DEL TRIADE.


            End If
        End If


        ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE


        ' END IF SI CONTROLLA CHE m_objAssElements abbia un componente triade


    End Function
    ''' <summary>
    ''' Returns the expression of the triad's first parameter, the X position. It returns an empty
    ''' string when no element is bound, when there is no triParameters component, or when the
    ''' parameter is missing.
    ''' </summary>
    Public Function GetParamExpression_X() As String


        ' CAPITOLO: GetParamExpression_X
        ' DESCRIZIONE: si utilizza la funzione GetParamExpression_X
        ' per prendere le espressioni dell'asse X del triade.

        ' PARAMETRI (Argomenti): NESSUNO
        ' VALORE DI RITORNO: le espressioni X del triade.
        ' per esempio "L-1"

        GetParamExpression_X = ""


        ' SI CONTROLLA CHE m_objAssElements SIA INIZIALIZZATO


        If (m_objAssElements Is Nothing) Then
            Exit Function

            ' SI CONTROLLA CHE m_objAssElements abbia un componente triade


        End If
        ' SI CONTROLLA CHE m_objAssElements abbia un componente triade

        If (m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0) Then

            ' DICHIARAZIONE VARIABILI


            Dim oTriade As Object
            Dim nParamIndex As Long


            ' SI INIZIALIZZA LA VARIABILE oTriade

            oTriade = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)


            ' SI INIZIALIZZA LA VARIABILE nParamIndex CON IL PARAMETRO 1 DEL COMPONENTE 1 DEL COMPONENTE
            ' m_objAssElements.Components(triParameters).Items(nParamIndex).

            nParamIndex = oTriade.GetParameterAt(1)


            ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE

            If (oTriade.HasParameter(nParamIndex) = True) Then


                ' SI RITORNANO LE ESPRESSIONI X DEL TRIADE.

                GetParamExpression_X = oTriade.ParameterExpression(nParamIndex)

            End If
        End If


        ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE


        ' END IF SI CONTROLLA CHE m_objAssElements abbia un componente triade


    End Function
    ''' <summary>
    ''' Returns the expression of the triad's second parameter, the Y position, or an empty string
    ''' in the same missing cases as GetParamExpression_X.
    ''' </summary>
    Public Function GetParamExpression_Y() As String


        ' CAPITOLO: GetParamExpression_Y
        ' DESCRIZIONE: si utilizza la funzione GetParamExpression_Y
        ' per prendere le espressioni dell'asse Y del triade.

        ' PARAMETRI (Argomenti): NESSUNO
        ' VALORE DI RITORNO: le espressioni Y del triade.
        ' per esempio "L-1"

        GetParamExpression_Y = ""


        ' SI CONTROLLA CHE m_objAssElements SIA INIZIALIZZATO


        If (m_objAssElements Is Nothing) Then
            Exit Function

            ' SI CONTROLLA CHE m_objAssElements abbia un componente triade


        End If
        ' SI CONTROLLA CHE m_objAssElements abbia un componente triade

        If (m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0) Then

            ' DICHIARAZIONE VARIABILI


            Dim oTriade As Object
            Dim nParamIndex As Long


            ' SI INIZIALIZZA LA VARIABILE oTriade

            oTriade = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)


            ' SI INIZIALIZZA LA VARIABILE nParamIndex CON IL PARAMETRO 2 DEL COMPONENTE 1 DEL COMPONENTE
            ' m_objAssElements.Components(triParameters).Items(nParamIndex).

            nParamIndex = oTriade.GetParameterAt(2)


            ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE

            If (oTriade.HasParameter(nParamIndex) = True) Then


                ' SI RITORNANO LE ESPRESSIONI Y DEL TRIADE.

                GetParamExpression_Y = oTriade.ParameterExpression(nParamIndex)

            End If
        End If


        ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE


        ' END IF SI CONTROLLA CHE m_objAssElements abbia un componente triade


    End Function
    ''' <summary>
    ''' Returns the expression of the triad's third parameter, the Z position, or an empty string in
    ''' the same missing cases as GetParamExpression_X.
    ''' </summary>
    Public Function GetParamExpression_Z() As String


        ' CAPITOLO: GetParamExpression_Z
        ' DESCRIZIONE: si utilizza la funzione GetParamExpression_Z
        ' per prendere le espressioni dell'asse Z del triade.

        ' PARAMETRI (Argomenti): NESSUNO
        ' VALORE DI RITORNO: le espressioni Z del triade.
        ' per esempio "L-1"

        GetParamExpression_Z = ""


        ' SI CONTROLLA CHE m_objAssElements SIA INIZIALIZZATO


        If (m_objAssElements Is Nothing) Then
            Exit Function

            ' SI CONTROLLA CHE m_objAssElements abbia un componente triade


        End If
        ' SI CONTROLLA CHE m_objAssElements abbia un componente triade

        If (m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0) Then

            ' DICHIARAZIONE VARIABILI


            Dim oTriade As Object
            Dim nParamIndex As Long


            ' SI INIZIALIZZA LA VARIABILE oTriade

            oTriade = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)


            ' SI INIZIALIZZA LA VARIABILE nParamIndex CON IL PARAMETRO 3 DEL COMPONENTE 1 DEL COMPONENTE
            ' m_objAssElements.Components(triParameters).Items(nParamIndex).

            nParamIndex = oTriade.GetParameterAt(3)


            ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE

            If (oTriade.HasParameter(nParamIndex) = True) Then


                ' SI RITORNANO LE ESPRESSIONI Z DEL TRIADE.

                GetParamExpression_Z = oTriade.ParameterExpression(nParamIndex)

            End If
        End If


        ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE


        ' END IF SI CONTROLLA CHE m_objAssElements abbia un componente triade


    End Function
    ''' <summary>
    ''' Returns the current value of the triad's first parameter, the X position. It returns 0.0
    ''' when no triad parameter is available, so a caller cannot tell a missing triad from a
    ''' position of zero.
    ''' </summary>
    Public Function GetParamValue_X() As Double


        ' CAPITOLO: GetParamValue_X
        ' DESCRIZIONE: si utilizza la funzione GetParamValue_X
        ' per prendere i valori dell'asse X del triade.

        ' PARAMETRI (Argomenti): NESSUNO
        ' VALORE DI RITORNO: i valori X del triade.

        GetParamValue_X = 0.0


        ' SI CONTROLLA CHE m_objAssElements SIA INIZIALIZZATO


        If (m_objAssElements Is Nothing) Then
            Exit Function

            ' SI CONTROLLA CHE m_objAssElements abbia un componente triade


        End If
        ' SI CONTROLLA CHE m_objAssElements abbia un componente triade

        If (m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0) Then

            ' DICHIARAZIONE VARIABILI


            Dim oTriade As Object
            Dim nParamIndex As Long


            ' SI INIZIALIZZA LA VARIABILE oTriade

            oTriade = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)


            ' SI INIZIALIZZA LA VARIABILE nParamIndex CON IL PARAMETRO 1 DEL COMPONENTE 1 DEL COMPONENTE
            ' m_objAssElements.Components(triParameters).Items(nParamIndex).

            nParamIndex = oTriade.GetParameterAt(1)


            ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE

            If (oTriade.HasParameter(nParamIndex) = True) Then


                ' SI RITORNANO I VALORI X DEL TRIADE.

                GetParamValue_X = oTriade.ParameterValue(nParamIndex)

            End If
        End If


        ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE


        ' END IF SI CONTROLLA CHE m_objAssElements abbia un componente triade


    End Function
    ''' <summary>
    ''' Returns the current value of the second parameter, the Y position, or 0.0 in the same
    ''' missing cases as GetParamValue_X.
    ''' </summary>
    Public Function GetParamValue_Y() As Double


        ' CAPITOLO: GetParamValue_Y
        ' DESCRIZIONE: si utilizza la funzione GetParamValue_Y
        ' per prendere i valori dell'asse Y del triade.

        ' PARAMETRI (Argomenti): NESSUNO
        ' VALORE DI RITORNO: i valori Y del triade.

        GetParamValue_Y = 0.0


        ' SI CONTROLLA CHE m_objAssElements SIA INIZIALIZZATO


        If (m_objAssElements Is Nothing) Then
            Exit Function

            ' SI CONTROLLA CHE m_objAssElements abbia un componente triade


        End If
        ' SI CONTROLLA CHE m_objAssElements abbia un componente triade

        If (m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0) Then

            ' DICHIARAZIONE VARIABILI


            Dim oTriade As Object
            Dim nParamIndex As Long


            ' SI INIZIALIZZA LA VARIABILE oTriade

            oTriade = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)


            ' SI INIZIALIZZA LA VARIABILE nParamIndex CON IL PARAMETRO 2 DEL COMPONENTE 1 DEL COMPONENTE
            ' m_objAssElements.Components(triParameters).Items(nParamIndex).

            nParamIndex = oTriade.GetParameterAt(2)


            ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE

            If (oTriade.HasParameter(nParamIndex) = True) Then


                ' SI RITORNANO I VALORI Y DEL TRIADE.

                GetParamValue_Y = oTriade.ParameterValue(nParamIndex)

            End If
        End If


        ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE


        ' END IF SI CONTROLLA CHE m_objAssElements abbia un componente triade


    End Function
    ''' <summary>
    ''' Returns the current value of the third parameter, the Z position, or 0.0 in the same missing
    ''' cases as GetParamValue_X.
    ''' </summary>
    Public Function GetParamValue_Z() As Double


        ' CAPITOLO: GetParamValue_Z
        ' DESCRIZIONE: si utilizza la funzione GetParamValue_Z
        ' per prendere i valori dell'asse Z del triade.

        ' PARAMETRI (Argomenti): NESSUNO
        ' VALORE DI RITORNO: i valori Z del triade.

        GetParamValue_Z = 0.0


        ' SI CONTROLLA CHE m_objAssElements SIA INIZIALIZZATO


        If (m_objAssElements Is Nothing) Then
            Exit Function

            ' SI CONTROLLA CHE m_objAssElements abbia un componente triade


        End If
        ' SI CONTROLLA CHE m_objAssElements abbia un componente triade

        If (m_objAssElements.Components(DordaTra.EyeShapeComponentTypes.triParameters).Count > 0) Then

            ' DICHIARAZIONE VARIABILI


            Dim oTriade As Object
            Dim nParamIndex As Long


            ' SI INIZIALIZZA LA VARIABILE oTriade

            oTriade = m_objAssElements.Components(EyeShapeComponentTypes.triParameters).Item(1)


            ' SI INIZIALIZZA LA VARIABILE nParamIndex CON IL PARAMETRO 3 DEL COMPONENTE 1 DEL COMPONENTE
            ' m_objAssElements.Components(triParameters).Items(nParamIndex).

            nParamIndex = oTriade.GetParameterAt(3)


            ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE

            If (oTriade.HasParameter(nParamIndex) = True) Then


                ' SI RITORNANO I VALORI Z DEL TRIADE.

                GetParamValue_Z = oTriade.ParameterValue(nParamIndex)

            End If
        End If


        ' SI VERIFICA SE IL PARAMETRO DEL TRIADE ESISTE


        ' END IF SI CONTROLLA CHE m_objAssElements abbia un componente triade


    End Function
    ''' <summary>
    ''' Replaces every whole-word occurrence of strToSearch in strExp with strToReplace, ignoring
    ''' case. A hit that is only part of a longer word is left as it is. A word ends at a character
    ''' from strTokens, a line feed, a carriage return, or either end of the string. Period,
    ''' underscore, letters and digits are not delimiters, so "A.L" or "L_2" count as one word. For
    ''' example, strExp "L-1+LL" with strToSearch "L" and strToReplace "W" gives "W-1+LL". The first
    ''' L stands alone. The two hits inside "LL" widen to the word "LL" and do not match.
    ''' </summary>
    Private Function ExprReplace(ByVal strExp As String, ByVal strToSearch As String, ByVal strToReplace As String) As String


        ' CAPITOLO: ExprReplace
        ' DESCRIZIONE: si utilizza la funzione ExprReplace
        ' per fare la sostituzione della sotto-stringa strToSearch
        ' in strExp con strToReplace
        ' PARAMETRI (Argomenti):
        ' strExp = Stringa di espressione.
        ' strToSearch = è la sotto-stringa da sostituire.
        ' strToReplace = sostituirà la sotto-stringa strToSearch.
        ' VALORE DI RITORNO: una stringa di espressione.

        ' DICHIARAZIONE VARIABILI


        Dim nPos As Integer
        Dim nStart As Integer
        Dim nPosStart As Integer
        Dim nPosEnd As Integer
        Dim n As Integer
        Dim strC As String
        Dim strTokens As String
        Dim strWord As String
        Dim strPre As String
        Dim strPost As String


        ' SI PRENDONO I SIMBOLI (O DELIMITATORI) NECESSARI PER DETERMINARE
        ' QUALE SOTTO-STRINGA DI strExp DOVRA' ESSERE SOSTITUITA.

        strTokens = "[,()-+*%/= '~!&|<>:;#  " & Chr(34)


        ' SI CERCANO TUTTI GLI ELEMENTI DI strToSearch IN strExp

        nStart = 1

        ' Each pass searches from one character after the last hit, so overlapping hits such as
        ' the second L of "LL" are still visited. After a replacement the search resumes just past
        ' the inserted text. The loop ends when InStr finds nothing at or after nStart.
        Do


            ' SI CONTROLLA LA POSIZIONE DELL'ELEMENTO

            nPos = InStr(nStart, strExp, strToSearch, CompareMethod.Text)


            ' SI CONTROLLA LA POSIZIONE DELL'ELEMENTO

            If (nPos > 0) Then


                ' SI AGGIORNA LA POSIZIONE INIZIALE NELLA RICERCA

                nStart = nPos + 1

                ' Zero means no delimiter found yet. The checks after each scan turn it into the
                ' start or the end of the string.
                nPosStart = 0

                nPosEnd = 0


                ' SI VERIFICA LA PAROLA INIZIALE DEL DELIMITATORE

                For n = nPos - 1 To 1 Step -1

                    strC = Mid(strExp, n, 1)

                    ' Line feed and carriage return are added to the delimiters here, so
                    ' expressions that span lines still split at line breaks. The binary
                    ' comparison makes the character test exact.
                    nPosStart = InStr(1, strTokens & vbLf & vbCr, strC, CompareMethod.Binary)

                    If (nPosStart > 0) Then

                        ' The word starts one character after the delimiter, so the delimiter
                        ' itself stays in strPre.
                        nPosStart = n + 1

                        Exit For

                    End If


                    ' NEXT SI VERIFICA LA PAROLA INIZIALE DEL DELIMITATORE


                Next


                ' SI VERIFICA LA PAROLA INIZIALE DEL DELIMITATORE


                ' SI CONTROLLA IL DELIMITATORE INIZIALE

                If (nPosStart = 0) Then

                    ' No delimiter before the hit means the word starts at the first character.
                    nPosStart = 1

                End If


                ' SI CONTROLLA IL DELIMITATORE FINALE

                For n = nPos + 1 To Len(strExp)

                    ' This scan starts at nPos + 1, inside the hit, and stops at the first
                    ' delimiter found. That position is the end of the word, exclusive.
                    strC = Mid(strExp, n, 1)

                    nPosEnd = InStr(1, strTokens & vbLf & vbCr, strC, CompareMethod.Binary)

                    If (nPosEnd > 0) Then

                        ' nPosEnd points at the delimiter itself, which stays at the head of
                        ' strPost.
                        nPosEnd = n

                        Exit For

                    End If


                    ' NEXT SI CONTROLLA IL DELIMITATORE FINALE


                Next


                ' SI CONTROLLA IL DELIMITATORE FINALE

                If (nPosEnd = 0) Then

                    ' With no delimiter after the hit, the end is one past the last character, so
                    ' the word runs to the end of the string.
                    nPosEnd = Len(strExp) + 1

                End If

                ' The whole word around the hit is taken. Replacement happens only when this word
                ' equals strToSearch in upper case, that is, when the hit is the complete word.
                strWord = Mid(strExp, nPosStart, nPosEnd - nPosStart)


                ' SI FA LA SOSTITUZIONE CON UNA STRINGA SALVATA

                If (UCase(strWord) = UCase(strToSearch)) Then

                    strPre = ""

                    strPost = ""


                    ' SI PRENDE LA PRIMA PARTE DELLA STRINGA DI ESPRESSIONE

                    If (nPosStart > 1) Then

                        strPre = Left(strExp, nPosStart - 1)

                    End If


                    ' SI PRENDE L'ULTIMA PARTE DELLA STRINGA DI ESPRESSIONE

                    strPost = Mid(strExp, nPosEnd)


                    ' SI FA LA CONCATENAZIONE

                    strExp = strPre & strToReplace & strPost

                    nStart = nPosStart + Len(strToReplace)

                End If


                ' SI FA LA SOSTITUZIONE CON UNA STRINGA SALVATA


            End If
        Loop While (nPos > 0)


        ' SI RITORNA strExp

        ExprReplace = strExp


    End Function


End Class
