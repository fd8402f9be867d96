' Compares two objects of the same SAPquadaTec interop type property by property through
' reflection, recursing into nested object properties and walking the lines of collections. Every
' read goes through the interface named "I" plus the type name, so one routine handles plain
' objects, line collections (types exposing Count and positioned with SetCurrentLine) and field
' collections (type names ending in "Fields", matched by field name). Three Hashtables of
' concordances are passed unchanged down the recursion, so a property can be judged against a
' translated value instead of by raw equality. With a StreamWriter each difference becomes a
' semicolon-separated log line and the walk goes on; without one, the first difference returns
' False. Names in the exclusions list are skipped at every level.
Imports System.IO
Imports System.Reflection
Imports SAPquadaTec

Partial Public Class SBOTools

    ''' <summary>
    ''' Comparer les données d'un objet SBO avec les données d'un autre objet SBO
    ''' Les objets sources et destinations doivent être du même type 
    ''' </summary>
    ''' <param name="pObjectSource">Objet source sous forme d'un objet générique, pour obtenir une référence de l'objet utiliser la fonction GetSboObject</param>
    ''' <param name="pObjectDest">Objet destination sous forme d'un objet générique, pour obtenir une référence de l'objet utiliser la fonction GetSboObject</param>
    ''' <param name="pTypeObjSBO">Type de l'objet SBO à comparer</param>
    ''' <param name="exclusions">ArrayList contenant les champs à exclure de la comparaison</param>
    ''' <param name="ofileLog">StreamWriter à utiliser pour journaliser la comparaison. Facultatif : Si absent, la première différence éventuelle arrêtera la boucle </param>
    ''' <returns>Un booléen indiquant si la boucle a été arrêtée prématurément (Faux) ou non (Vrai)</returns>
    Public Shared Function CompareSboObjectFromAnother(ByRef pObjectSource As Object, ByRef pObjectDest As Object, ByVal pTypeObjSBO As String, Optional ByVal exclusions As ArrayList = Nothing, Optional ByRef ofileLog As StreamWriter = Nothing, Optional ByVal pConcordanceSrc As Hashtable = Nothing, Optional ByVal pConcordanceDst As Hashtable = Nothing, Optional ByVal pConcordanceDstReverse As Hashtable = Nothing) As Boolean
        ' Any exception not handled by an inner Try lands in the outer Catch at the end, which
        ' turns it into a False result.
        Try
            Dim sRet As Boolean
            Dim oValueIndexActuel As Object
            ' BoustPP starts as a plain Object and is turned into a one-element array by ReDim
            ' before each use. It is the argument array passed to GetValue for indexed properties
            ' and to Invoke for SetCurrentLine and Item.
            Dim BoustPP As Object = New Object
            ' A default empty list lets every later exclusions.Contains call run without a null
            ' check, and it is also what gets passed on to recursive calls.
            If exclusions Is Nothing Then exclusions = New ArrayList
            Dim oValueForAValueSBORef As String = ""
            Dim oValueForAValueSBODest As String = ""

            ' sRet only ever goes from True to False, and only when a log is present. Without a
            ' log, every difference returns at once instead.
            sRet = True

            ' With an empty table, every lookup by property name returns Nothing. The concordance
            ' branches are then never taken and each property falls through to direct comparison.
            If pConcordanceSrc Is Nothing Then pConcordanceSrc = New Hashtable
            If pConcordanceDst Is Nothing Then pConcordanceDst = New Hashtable
            If pConcordanceDstReverse Is Nothing Then pConcordanceDstReverse = New Hashtable

            ' The lookup is case-insensitive and does not throw when the name is unknown. In that
            ' case oType is Nothing, the GetInterface call on the next line fails, and the outer
            ' Catch returns False.
            Dim oType As Type = Type.GetType("SAPquadaTec." & pTypeObjSBO & ",Interop.SAPquadaTec", False, True)
            ' A type whose interface has no Count property is treated as a single object. One with
            ' Count goes to the collection branch further down.
            If oType.GetInterface("I" & pTypeObjSBO).GetProperty("Count") Is Nothing Then
                For Each oPi As PropertyInfo In oType.GetInterface("I" & pTypeObjSBO).GetProperties
                    ' The indexed property named Properties cannot be read without an index, so it
                    ' is read at each index 1 to 64. Each pair of values is compared on its own.
                    If oPi.Name = "Properties" AndAlso Not exclusions.Contains(oPi.Name) Then
                        For i As Integer = 1 To 64
                            ReDim BoustPP(0)
                            BoustPP(0) = i
                            ' The same one-element index array is passed to both getters, so both
                            ' objects are read at the same index i.
                            If (oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, BoustPP) <> oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, BoustPP)) Then
                                If Not ofileLog Is Nothing Then
                                    ' Log format is name(index);'source';'destination'. Carriage
                                    ' returns become spaces so each difference stays on one log
                                    ' line.
                                    ofileLog.WriteLine(oPi.Name & "(" & i.ToString & ");'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, BoustPP).ToString.Replace(vbCr, " ") & "';'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, BoustPP).ToString.Replace(vbCr, " ") & "'")
                                    sRet = False
                                Else
                                    Return False
                                End If
                            End If
                        Next
                    ElseIf oPi.PropertyType.ToString.StartsWith("SAPquadaTec") AndAlso Not oPi.PropertyType.ToString.StartsWith("SAPquadaTec.Bo") _
                    AndAlso Not oPi.PropertyType.ToString.StartsWith("SAPquadaTec.ItemTypeEnum") AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "OperationCode347Enum" AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "DiscountGroupBaseObjectEnum" AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "DiscountGroupRelationsEnum" AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "ShaamGroupEnum" AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "AssesseeTypeEnum" AndAlso Not oPi.PropertyType.IsEnum Then
                        ' This branch is reached for SAPquadaTec types that are neither Bo types
                        ' nor enums. These are compared by recursing with the type name stripped
                        ' of its namespace and the same concordance tables. Browser is always
                        ' skipped, whatever the exclusions.
                        If oPi.Name <> "Browser" AndAlso Not exclusions.Contains(oPi.Name) Then
                            Try
                                ' The nested child objects are read from both sides with their
                                ' property getters. The type name for the recursion is the
                                ' property type with its namespace removed, and the exclusions,
                                ' log and concordance tables go down unchanged. A False returned
                                ' by the child, including one caused by its own exception, counts
                                ' as a difference here.
                                If Not CompareSboObjectFromAnother(oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing), oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing), oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length), exclusions, ofileLog, pConcordanceSrc, pConcordanceDst, pConcordanceDstReverse) Then
                                    'Si on a demandé à journaliser, on journalise et on passe à la propriété suivante, ou sinon on arrête tout 
                                    If ofileLog Is Nothing Then
                                        Return False
                                    Else
                                        sRet = False
                                    End If
                                End If
                            Catch ex As Exception
                                ' pass
                            End Try
                        End If
                    ElseIf oPi.CanWrite AndAlso Not exclusions.Contains(oPi.Name) Then
                        Try
                            ' A translated comparison needs an entry for this property name in all
                            ' three tables. If any one is missing, the code skips ahead to the
                            ' direct comparison.
                            If pConcordanceSrc(oPi.Name) Is Nothing OrElse pConcordanceDst(oPi.Name) Is Nothing OrElse pConcordanceDstReverse(oPi.Name) Is Nothing Then
                                'pas de concordance
                            Else
                                'Faire la concordance sur tous ces champs à conditions que ces valeurs soient renseignées dans les tables de concordances
                                Dim oIndexSrc As Hashtable = pConcordanceSrc(oPi.Name)
                                Dim oIndexActuel As Hashtable = pConcordanceDst(oPi.Name)
                                Dim oIndexActuelInvert As Hashtable = pConcordanceDstReverse(oPi.Name)

                                ' The source value, as text, is looked up in the source table to
                                ' get a key. For example, source value "3" might map to key "K".
                                oValueForAValueSBORef = oIndexSrc(oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing).ToString)
                                ' The reverse table maps the destination value back to a key. That
                                ' key is only used in the log line, never in the decision.
                                oValueForAValueSBODest = oIndexActuelInvert(oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing).ToString)

                                ' The destination table turns the key into the expected
                                ' destination value, for example "K" to "7". A destination holding
                                ' "7" then matches. If the source value has no key, the expected
                                ' value is Nothing and the case is reported as "Index
                                ' introuvable".
                                oValueIndexActuel = If(oValueForAValueSBORef Is Nothing, Nothing, oIndexActuel(oValueForAValueSBORef))
                                If oValueIndexActuel IsNot Nothing Then
                                    ' The comparison is done on the text of both values, so a
                                    ' number and its string form compare equal.
                                    If (oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing).ToString <> oValueIndexActuel.ToString) Then
                                        If Not ofileLog Is Nothing Then
                                            ofileLog.WriteLine(oPi.Name & ";'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing).ToString.Replace(vbCr, " ") & "' (" & oValueForAValueSBORef & ");'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing).ToString.Replace(vbCr, " ") & "' (" & oValueForAValueSBODest & ");'")
                                            sRet = False
                                        Else
                                            Return False
                                        End If
                                    End If
                                Else
                                    If Not ofileLog Is Nothing Then
                                        ' This line is written when the source value or its key
                                        ' has no entry. The destination's reverse-mapped key is
                                        ' added for context.
                                        ofileLog.WriteLine(oPi.Name & ";" & oValueForAValueSBORef & ";Index introuvable (Valeur Actuelle : " & oValueForAValueSBODest & ");'")
                                        sRet = False
                                    Else
                                        Return False
                                    End If
                                End If
                                ' Once a translated comparison has run, the raw comparison below
                                ' must not also run, since it would flag every value that was
                                ' correctly translated.
                                Continue For
                            End If

                            ' Without concordance, values are compared with the late-bound <>
                            ' operator, which compares by value and not by reference.
                            If oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing) <> oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing) Then
                                If Not ofileLog Is Nothing Then
                                    ofileLog.WriteLine(oPi.Name & ";'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing).ToString.Replace(vbCr, " ") & "';'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing).ToString.Replace(vbCr, " ") & "'")
                                    sRet = False
                                Else
                                    Return False
                                End If
                            End If
                        Catch ex As Exception
                            'pass
                        End Try
                    End If
                Next
            Else
                ' Collections whose type name ends in "Fields" take the last branch: fields are
                ' paired by name there, not by line position.
                If Not pTypeObjSBO.EndsWith("Fields") Then
                    ' Collections with different line counts cannot be paired line by line.
                    If (oType.GetInterface("I" & pTypeObjSBO).GetProperty("Count").GetValue(pObjectSource, Nothing) <> oType.GetInterface("I" & pTypeObjSBO).GetProperty("Count").GetValue(pObjectDest, Nothing)) Then
                        If Not ofileLog Is Nothing Then
                            ofileLog.WriteLine(pTypeObjSBO & ";nombre d'éléments différents;nombre d'éléments différents")
                            sRet = False
                        End If
                        ' A count mismatch is logged when a log is present. Either way the
                        ' function returns at once, unlike other differences, which only clear
                        ' sRet.
                        Return False
                    End If
                    ' i runs from 1 to the source Count and is the number shown in log lines.
                    ' SetCurrentLine takes i - 1, a zero-based line.
                    For i As Integer = 1 To oType.GetInterface("I" & pTypeObjSBO).GetProperty("Count").GetValue(pObjectSource, Nothing)
                        BoustPP = New Object
                        ReDim BoustPP(0)
                        ' The default pairing is the destination line at the same position as the
                        ' source line.
                        BoustPP(0) = i - 1
                        ' Positionner l'objet source sur la bonne ligne
                        oType.GetInterface("I" & pTypeObjSBO).GetMethod("SetCurrentLine").Invoke(pObjectSource, BoustPP)

                        ' Positionner l'objet destination sur la ligne qui correspond
                        If pTypeObjSBO.EndsWith("Items_Prices") AndAlso pConcordanceSrc("PriceList") IsNot Nothing AndAlso pConcordanceDst("PriceList") IsNot Nothing Then
                            Dim oIndexSrc As Hashtable = pConcordanceSrc("PriceList")
                            Dim oIndexActuel As Hashtable = pConcordanceDst("PriceList")
                            ' The source table is looked up with the PriceList value as text, as
                            ' for the other properties. The destination table gives a 1-based
                            ' position, hence the minus one.
                            oValueForAValueSBORef = oIndexSrc(oType.GetInterface("I" & pTypeObjSBO).GetProperty("PriceList").GetValue(pObjectSource, Nothing).ToString)
                            ' The destination table gives a 1-based position for the translated
                            ' price list key, hence the minus one. An unknown key yields Nothing,
                            ' which becomes -1 here and leads to the "Liste de prix introuvable"
                            ' line below.
                            BoustPP(0) = oIndexActuel(oValueForAValueSBORef) - 1
                        Else
                            ' For other collections, checkAllLines may propose a destination line.
                            ' Any result other than -1 that differs from i - 1 replaces the
                            ' default position. -1 keeps the same-position pairing.
                            Dim lPos As Integer = checkAllLines(pObjectSource, pObjectDest, pTypeObjSBO, exclusions)
                            If lPos <> -1 And lPos <> BoustPP(0) Then
                                BoustPP(0) = lPos
                            End If
                        End If

                        ' A negative position means no destination line could be chosen for this
                        ' source line.
                        If BoustPP(0) >= 0 Then
                            ' The destination is moved only here, after its position is settled.
                            ' The source was already moved at the top of the loop.
                            oType.GetInterface("I" & pTypeObjSBO).GetMethod("SetCurrentLine").Invoke(pObjectDest, BoustPP)
                            ' Properties of the current line are compared with the same rules as
                            ' for a single object. The indexed Properties case and the Browser
                            ' skip are not used here.
                            For Each oPi As PropertyInfo In oType.GetInterface("I" & pTypeObjSBO).GetProperties
                                If oPi.PropertyType.ToString.StartsWith("SAPquadaTec") AndAlso Not oPi.PropertyType.ToString.StartsWith("SAPquadaTec.Bo") _
                                AndAlso Not oPi.PropertyType.ToString.StartsWith("SAPquadaTec.ItemTypeEnum") AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "OperationCode347Enum" AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "DiscountGroupBaseObjectEnum" AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "DiscountGroupRelationsEnum" AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "ShaamGroupEnum" AndAlso oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length) <> "AssesseeTypeEnum" AndAlso Not oPi.PropertyType.IsEnum Then
                                    Try
                                        If Not exclusions.Contains(oPi.Name) Then
                                            ' The nested object of the current source line is
                                            ' compared with the nested object of the chosen
                                            ' destination line. The recursion runs on whatever
                                            ' lines the two sides are set to at this point.
                                            If Not CompareSboObjectFromAnother(oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing), oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing), oPi.PropertyType.ToString.Substring("SAPquadaTec.".Length), exclusions, ofileLog, pConcordanceSrc, pConcordanceDst, pConcordanceDstReverse) Then
                                                'Si on a demandé à journaliser, on journalise et on passe à la propriété suivante, ou sinon on arrête tout 
                                                If ofileLog Is Nothing Then
                                                    Return False
                                                Else
                                                    sRet = False
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' pass
                                    End Try
                                ElseIf oPi.CanWrite AndAlso Not exclusions.Contains(oPi.Name) Then
                                    Try
                                        ' The concordance tables are keyed by property name only,
                                        ' so the same translation applies to every line of the
                                        ' collection.
                                        If pConcordanceSrc(oPi.Name) Is Nothing OrElse pConcordanceDst(oPi.Name) Is Nothing OrElse pConcordanceDstReverse(oPi.Name) Is Nothing Then
                                            'pas de concordance
                                        Else
                                            'Faire la concordance sur tous ces champs à conditions que ces valeurs soient renseignées dans les tables de concordances
                                            Dim oIndexSrc As Hashtable = pConcordanceSrc(oPi.Name)
                                            Dim oIndexActuel As Hashtable = pConcordanceDst(oPi.Name)
                                            Dim oIndexActuelInvert As Hashtable = pConcordanceDstReverse(oPi.Name)

                                            oValueForAValueSBORef = oIndexSrc(oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing).ToString)
                                            oValueForAValueSBODest = oIndexActuelInvert(oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing).ToString)

                                            ' As for single objects, the chain is source value to
                                            ' key to expected destination value. The difference is
                                            ' that log lines here carry the 1-based line number i.
                                            oValueIndexActuel = If(oValueForAValueSBORef Is Nothing, Nothing, oIndexActuel(oValueForAValueSBORef))
                                            If oValueIndexActuel IsNot Nothing Then
                                                If oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing).ToString <> oValueIndexActuel.ToString Then
                                                    If Not ofileLog Is Nothing Then
                                                        ofileLog.WriteLine(oPi.Name & " (Ligne " & i.ToString & ");'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing).ToString & "'(" & oValueForAValueSBORef & ");'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing).ToString.Replace(vbCr, " ") & "'(" & oValueForAValueSBODest & ")")
                                                        sRet = False
                                                    Else
                                                        Return False
                                                    End If
                                                End If
                                            Else
                                                If Not ofileLog Is Nothing Then
                                                    ofileLog.WriteLine(oPi.Name & " (Ligne " & i.ToString & ");" & oValueForAValueSBORef & ";Index introuvable (Valeur Actuelle : " & oValueForAValueSBODest & ");'")
                                                    sRet = False
                                                Else
                                                    Return False
                                                End If
                                            End If
                                            ' Skips the raw comparison for a property already
                                            ' judged through the concordance tables.
                                            Continue For
                                        End If

                                        ' Direct late-bound value comparison, used when the
                                        ' property has no entry in the three tables.
                                        If oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing) <> oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing) Then

                                            If Not ofileLog Is Nothing Then
                                                ofileLog.WriteLine(oPi.Name & " (Ligne " & i.ToString & ");'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectSource, Nothing).ToString.Replace(vbCr, " ") & "';'" & oType.GetInterface("I" & pTypeObjSBO).GetProperty(oPi.Name).GetValue(pObjectDest, Nothing).ToString.Replace(vbCr, " ") & "'")
                                                sRet = False
                                            Else
                                                Return False
                                            End If
                                        End If
                                    Catch ex As Exception
                                        'pass
                                    End Try
                                End If
                            Next
                        Else
                            If Not ofileLog Is Nothing Then
                                ' The log shows the translated price list key, or an empty field
                                ' when none was found.
                                ofileLog.WriteLine((pTypeObjSBO + " (Ligne " & i.ToString & ")" & ";") + IIf(oValueForAValueSBORef Is Nothing, "", oValueForAValueSBORef) + ";Liste de prix introuvable")
                                sRet = False
                            Else
                                Return False
                            End If
                        End If
                    Next
                Else
                    'Si c'est un recorset, les colonnes doivent être identiques sans vérification supplémentaire
                    'on vérifie par rapport à la source
                    For i As Integer = 1 To oType.GetInterface("I" & pTypeObjSBO).GetProperty("Count").GetValue(pObjectSource, Nothing)
                        BoustPP = New Object
                        ReDim BoustPP(0)
                        BoustPP(0) = i - 1
                        If oType.GetInterface("I" & pTypeObjSBO).GetProperty("Count").GetValue(pObjectDest, Nothing) >= i Then
                            ' The source field is taken by zero-based position. The argument array
                            ' is then rebuilt to hold its name.
                            Dim oFieldSource As Field = oType.GetInterface("I" & pTypeObjSBO).GetMethod("Item").Invoke(pObjectSource, BoustPP)
                            BoustPP = New Object
                            ReDim BoustPP(0)
                            ' The destination field is looked up by the source field's name, so
                            ' the two sides may list their fields in different orders.
                            BoustPP(0) = oFieldSource.Name

                            Dim oFieldDest As Field
                            Try
                                ' A failed lookup by name throws inside Invoke and is handled by
                                ' the Catch below.
                                oFieldDest = oType.GetInterface("I" & pTypeObjSBO).GetMethod("Item").Invoke(pObjectDest, BoustPP)
                                ' The value comparison runs first and exclusions are checked after
                                ' it, so an excluded field that differs is never reported.
                                If oFieldDest.Value <> oFieldSource.Value AndAlso Not exclusions.Contains(oFieldSource.Name) Then
                                    If Not ofileLog Is Nothing Then
                                        sRet = False
                                        ofileLog.WriteLine(oFieldSource.Name & ";'" & oFieldSource.Value.ToString.Replace(vbCr, " ") & "';'" & oFieldDest.Value.ToString.Replace(vbCr, " ") & "'")
                                    Else
                                        Return False
                                    End If
                                End If
                            Catch
                                ' A field missing from the destination only produces a log line.
                                ' sRet is left as it is and the loop goes on to the next field,
                                ' with or without a log.
                                If Not ofileLog Is Nothing Then
                                    ofileLog.WriteLine(oFieldSource.Name & ";'" & oFieldSource.Value.ToString.Replace(vbCr, " ") & "';Le Champ n'existe pas")
                                End If
                            End Try
                        End If
                    Next
                End If
            End If
            ' True means no difference was found. With a log, False means at least one difference
            ' was written.
            Return sRet
        Catch ex As Exception
            ' The error is recorded in the shared LastError fields so the caller can read it after
            ' getting False back.
            LastErrorNum = -1
            LastErrorString = "Une exception s'est produite lors de la vérification de l'objet " & pTypeObjSBO & " : " & ex.Message
            LastErrorSource = ex.StackTrace

            If Not ofileLog Is Nothing Then
                ofileLog.WriteLine(pTypeObjSBO & ";;Une exception s'est produite lors de la vérification de l'objet " & pTypeObjSBO & " : " & ex.Message & ex.StackTrace)
            End If
            ' An exception always ends this level with False. When this call is a recursive one,
            ' the caller treats that as a difference.
            Return False
        End Try
    End Function
End Class
