Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports ObsaTix.Objets
Imports System.Windows.Forms
Imports System.Xml
Imports SAPbouiCOM

Partial Public Class SBOTools


#Region "Classe UI"

    Partial Public Class UI

#Region "Application Events"

#Region "Form Events"

        ''' <summary>
        ''' Only forms registered in Forms.htForms under their UID are handled; every other form's
        ''' events pass through untouched. Errors inside go to the status bar, and anything escaping
        ''' that goes to a message box.
        ''' </summary>
        Private Shared Sub SBOapp_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles SBOApp.ItemEvent
            Try
                ' On load la version PCL 
                Static SearchLayoutMode As Boolean = True
                ' SearchLayoutMode is a static shared by every registered form. The first
                ' after-action picker click on any form turns it off for the rest of the session.
                ' From then on, no form records or replays picker clicks.
                Try
                    Dim htForms As Hashtable = SBOTools.UI.Forms.htForms ' PCL
                    If htForms.ContainsKey(FormUID) Then
                        Dim f As clsSBOForms = htForms(FormUID)
                        Dim oitms As SAPbouiCOM.Items = f.SBOForm.Items
                        ' La règle de passage par le BeforeAction de l'event:
                        ' Dès que l'event est BeforeAction == False 
                        ' Commencant par le BeforeAction == False de la gestion des CFLs
                        ' Puis pour l'appel de l'utilisateur
                        ' Le clsSBOForms joue le rôle qui sera chargé de normaliser l'interception
                        ' de ces events et les bons ParamTypes pour le Handler V2

                        ' Appels avec BeforeAction == true
                        If pVal.BeforeAction Then
                            ' The form's own handler sees the before-action event first, so it can
                            ' set BubbleEvent to False. The picker capture and the automatic save
                            ' below both test BubbleEvent after it.
                            f.ItemEvent(pVal, BubbleEvent)
                            ' Gestion pour compatibilité avec le mode PCL
                            ' La conversion du EVENT de la CFL associée au UserDataSource
                            ' se fait au BeforeAction == False
                            ' Des lors pour la compatibilité avec l'ancien mode PCL
                            ' lorsqu'on capture la CFL "Bidon" il est préférable de bubble the event (i.e n'y touche pas)
                            If SearchLayoutMode Then
                                ' The picker position is stored only when the form's handler left
                                ' BubbleEvent True. It is replayed on the next after-action
                                ' FORM_ACTIVATE of the same form, through the user data source
                                ' copy and then PickerEvent.
                                If BubbleEvent = True AndAlso pVal.EventType = SAPbouiCOM.BoEventTypes.et_PICKER_CLICKED Then
                                    With f
                                        .PickerClicked = True
                                        .PickerClicked_ItemUID = pVal.ItemUID
                                        .PickerClicked_ColUID = pVal.ColUID
                                        .PickerClicked_Row = pVal.Row
                                    End With
                                End If
                            End If

                        Else ' Avec BeforeAction == false
                            If SearchLayoutMode Then
                                If pVal.EventType = SAPbouiCOM.BoEventTypes.et_PICKER_CLICKED Then
                                    ' SearchLayoutMode is never set back to True in this code.
                                    SearchLayoutMode = False
                                ElseIf pVal.EventType = SAPbouiCOM.BoEventTypes.et_FORM_ACTIVATE Then

                                    If f.PickerClicked Then
                                        With f
                                            ' Gestion pour compatibilité avec l'augien mode PCL
                                            ' La conversion du EVENT de la CFL associée au UserDataSource
                                            ' se fait au BeforeAction == False
                                            ' Des lors pour la compatibilité avec l'ancien mode PCL
                                            ' lorsqu'on capture la CFL "Bidon" il est préférable de bubble the event (i.e n'y touche pas)
                                            Try
                                                ' Only an item bound to a user data source (bound,
                                                ' with an empty table name) has its value copied
                                                ' into that source under its alias. Any failure here
                                                ' is caught, so PickerEvent below still runs.
                                                Dim otxtitem = oitms.Item(.PickerClicked_ItemUID).Specific
                                                If otxtitem.DataBind.DataBound AndAlso otxtitem.DataBind.TableName = "" Then
                                                    f.SBOForm.DataSources.UserDataSources.Item(otxtitem.DataBind.Alias).ValueEx = otxtitem.Value
                                                End If
                                                otxtitem = Nothing

                                            Catch exatttxt As Exception
                                            End Try


                                            ' Cette façon de faire l'appel a PickerEvent laisse place a
                                            ' un choix du dev avec un BeforeAction = true
                                            ' en invoquant la méthode gérant ses forms
                                            ' qui permet de maitriser BubbleEvent
                                            .PickerEvent(.PickerClicked_ItemUID, _
                                                         .PickerClicked_ColUID, _
                                                         .PickerClicked_Row)

                                            ' Clearing the flag makes the replay happen once per
                                            ' picker click. Without it, every later activation of
                                            ' the form would call PickerEvent again.
                                            .PickerClicked = False
                                        End With
                                    End If

                                End If
                            End If

                            ' Fixeur automatique de la ValueCFL pour les UserDataSource
                            If f.CFLAutoManaged AndAlso pVal.EventType = SAPbouiCOM.BoEventTypes.et_CHOOSE_FROM_LIST Then
                                ' CFL auto handling runs before the form's after-action handler
                                ' below.
                                ManageCFLEvent(pVal)
                            End If

                            ' Appels avec BeforeAction == false
                            If Not pVal.BeforeAction Then
                                f.ItemEvent(pVal, BubbleEvent)
                            End If
                        End If

                        '-----------------------------------------------------------------------------'
                        ' gestion automatique des saisies
                        '-----------------------------------------------------------------------------'
                        If f.AutoManaged AndAlso pVal.BeforeAction AndAlso BubbleEvent <> False Then
                            ' Saisie en cours
                            ' Gestion du bouton de validation
                            Select Case pVal.ItemUID
                                Case "1"
                                    Select Case pVal.EventType
                                        Case BoEventTypes.et_ITEM_PRESSED
                                            Select Case f.SBOForm.Mode
                                                Case BoFormMode.fm_OK_MODE
                                                    f.Close()
                                                Case BoFormMode.fm_UPDATE_MODE, BoFormMode.fm_ADD_MODE, BoFormMode.fm_EDIT_MODE
                                                    ' Si la saisie est automatique
                                                    If f.AutoManage.AutoSave Then
                                                        ' On tente de le sauvegarder
                                                        Dim iResult As Integer = f.AutoManage.Save()

                                                        ' Save returns 0 on success. Any other value cancels
                                                        ' the press and throws with LastErrorString, or with
                                                        ' the DI company's last error description when that
                                                        ' string is empty. The inner catch then shows the
                                                        ' message in the status bar.
                                                        If iResult = 0 Then
                                                            ' Sauvegarde réussie, on passe en mode OK
                                                            oitms.Item(f.AutoManage.KeyField_ItemName).Specific.Active = False
                                                            ' The key field is deactivated and disabled before
                                                            ' the switch to OK mode, so a saved key cannot be
                                                            ' edited. Menus "1282" and "1281" enable it again.
                                                            f.SBOForm.Items.Item(f.AutoManage.KeyField_ItemName).Enabled = False
                                                            f.SBOForm.Mode = BoFormMode.fm_OK_MODE
                                                        Else
                                                            ' Erreur pendant la sauvegarde
                                                            BubbleEvent = False
                                                            If LastErrorString <> "" Then
                                                                Throw New Exception(LastErrorString)
                                                            Else
                                                                Throw New Exception(SBOcomp.GetLastErrorDescription)
                                                            End If
                                                        End If
                                                    End If
                                                Case BoFormMode.fm_FIND_MODE
                                                    If f.AutoManage.AutoSearch Then
                                                        ' Search runs in the before-action pass. The
                                                        ' after-action pass on the same press then loads the
                                                        ' record whose key ended up in the key field.
                                                        f.AutoManage.Search()
                                                    End If

                                            End Select
                                        Case SAPbouiCOM.BoEventTypes.et_FORM_DEACTIVATE
                                            '  On ne touche à rien
                                        Case Else
                                            '  On ne touche à rien
                                    End Select
                                Case Else
                                    '  On ne touche à rien
                            End Select


                        ElseIf f.AutoManaged AndAlso (Not pVal.BeforeAction) Then
                            ' Après la saisie
                            If BubbleEvent Then
                                Select Case pVal.EventType

                                    Case BoEventTypes.et_ITEM_PRESSED

                                        Select Case pVal.ItemUID
                                            Case "1"
                                                ' On charge la donnée 
                                                Select Case f.SBOForm.Mode
                                                    Case BoFormMode.fm_FIND_MODE
                                                        ' Si on est en mode recherche, c'est qu'une recherche à été demandée, il faut donc charger un enregistrement
                                                        If SboActiveForm.UniqueID = FormUID AndAlso
                                                            f.AutoManage.AutoSearch Then
                                                            ' A record is loaded only when this form is the
                                                            ' active one and the key field is not empty. An
                                                            ' empty key only shows a status bar message and
                                                            ' leaves the form as it is.
                                                            Dim KeyFieldValue As String = CType(f.SBOForm.Items.Item(f.AutoManage.KeyField_ItemName).Specific, EditText).Value
                                                            If KeyFieldValue <> "" Then
                                                                f.AutoManage.Load(KeyFieldValue)
                                                            Else
                                                                SetStatusBarMessage("Aucun enregistrement concordant trouvé  '" & f.SBOForm.Title & "' (" & My.Application.Info.ProductName & "." & f.SBOForm.TypeEx & ")", BoMessageTime.bmt_Medium, True)
                                                            End If
                                                        End If
                                                End Select
                                            Case Else
                                                '  On ne touche à rien
                                        End Select

                                    Case BoEventTypes.et_FORM_ACTIVATE
                                        ' This loads the key field value even when it is empty. It
                                        ' applies only in find mode with the key field active.
                                        ' Browse menus are then enabled or disabled to match
                                        ' AutoBrowse on every after-action activation.
                                        If f.AutoManage.AutoSearch AndAlso f.SBOForm.Mode = BoFormMode.fm_FIND_MODE AndAlso f.SBOForm.ActiveItem = f.AutoManage.KeyField_ItemName Then
                                            f.AutoManage.Load(CType(f.SBOForm.Items.Item(f.AutoManage.KeyField_ItemName).Specific, EditText).Value)
                                        End If
                                        f.AutoManage.EnableBrowseMenus(f.AutoManage.AutoBrowse)
                                End Select
                            End If
                        End If
                    End If
                Catch ex As Exception
                    SetStatusBarMessage(My.Application.Info.ProductName & " : SBOapp_ItemEvent : " & ex.Message & " (Détails: FormType=" & pVal.FormTypeEx.ToString & ",FormUID=" & pVal.FormUID.ToString & ",ItemUID=" & pVal.ItemUID.ToString & ",Evt=" & pVal.EventType.ToString & " " & ex.StackTrace & ")", BoMessageTime.bmt_Medium, True)
                End Try
            Catch exGlobal As Exception
                MsgBox(exGlobal.Message & vbCrLf & exGlobal.StackTrace, MsgBoxStyle.Critical, "Exception SBOTOOLS")
            End Try
        End Sub

        ''' <summary>
        ''' Menu events carry no form UID, so the active form is used to find the registered
        ''' wrapper. If the active form cannot be read, the event passes untouched. The form handler
        ''' runs first. Automatic new and browse run only before the action and only if BubbleEvent
        ''' is still True; nothing runs after.
        ''' </summary>
        Private Shared Sub SBOApp_MenuEvent(ByRef pVal As SAPbouiCOM.MenuEvent, ByRef BubbleEvent As Boolean) Handles SBOApp.MenuEvent
            Try
                Try
                    ' filtering on pVal.FormType = 0 dont seems to work
                    Try
                        If SboActiveForm Is Nothing Then Exit Sub
                    Catch exActive As Exception
                        Exit Sub
                    End Try

                    Dim FormUID As String = SboActiveForm.UniqueID
                    Dim htForms As Hashtable = SBOTools.UI.Forms.htForms

                    If htForms.ContainsKey(FormUID) Then
                        Dim f As clsSBOForms = htForms(FormUID)
                        f.MenuEvent(pVal, BubbleEvent)

                        ' Or you can use the automatic_options of the form.
                        ' ( 2007 Only )
                        If f.AutoManaged Then
                            '-----------------------------------------------------------------------------'
                            ' gestion automatique des saisies
                            '-----------------------------------------------------------------------------'
                            If pVal.BeforeAction Then
                                ' Tout d'abord avant le traitement, il y a peut-être une empêchement


                                If BubbleEvent Then
                                    Select Case pVal.MenuUID
                                        Case "1282", "1281" ' Tell the system we are going to add data
                                            If f.AutoManage.AutoNew Then
                                                ' New clears the form and re-enables the key field
                                                ' that a successful automatic save disabled.
                                                f.AutoManage.Clear()
                                                f.SBOForm.Items.Item(f.AutoManage.KeyField_ItemName).Enabled = True

                                            End If

                                        ' The browse menus leave BubbleEvent as it is, so the
                                        ' system still processes the menu after MoveFirst,
                                        ' MovePrevious, MoveNext or MoveLast.
                                        Case "1290" ' Tell the system we want to go the first row within this grid
                                            If f.AutoManage.AutoBrowse Then
                                                f.AutoManage.MoveFirst()
                                            End If

                                        Case "1289" ' Tell the system we want to go to the previous record within this grid
                                            If f.AutoManage.AutoBrowse Then
                                                f.AutoManage.MovePrevious()
                                            End If


                                        Case "1288" ' Tell the system we want to go to the next record within this grid
                                            If f.AutoManage.AutoBrowse Then
                                                f.AutoManage.MoveNext()
                                            End If

                                        Case "1291" ' Tell the system we want to go to the last record within this grid
                                            If f.AutoManage.AutoBrowse Then
                                                f.AutoManage.MoveLast()
                                            End If
                                    End Select
                                End If
                            End If
                            ' Pas de traitement après
                        End If
                    End If
                Catch ex As Exception
                    SetStatusBarMessage(My.Application.Info.ProductName & " : SBOApp_MenuEvent : " & ex.Message & ex.StackTrace, BoMessageTime.bmt_Medium, True)
                End Try
            Catch exGlobal As Exception
                MsgBox(exGlobal.Message & vbCrLf & exGlobal.StackTrace, MsgBoxStyle.Critical, "Exception SBOTOOLS")
            End Try
        End Sub

        ''' <summary>
        ''' A right-click goes only to the handler of the active form when it is registered. There
        ''' is no automatic handling here.
        ''' </summary>
        Private Shared Sub SBOApp_RightClickEvent(ByRef eventInfo As SAPbouiCOM.ContextMenuInfo, ByRef BubbleEvent As Boolean) Handles SBOApp.RightClickEvent
            Try
                Try
                    If SboActiveForm Is Nothing Then Exit Sub
                Catch exActive As Exception
                    Exit Sub
                End Try
                Dim FormUID As String = CType(SboActiveForm, SAPbouiCOM.Form).UniqueID
                Dim htForms As Hashtable = SBOTools.UI.Forms.htForms

                If htForms.ContainsKey(FormUID) Then
                    Dim f As clsSBOForms = htForms(FormUID)
                    f.RightClickEvent(eventInfo, BubbleEvent)
                End If
                htForms = Nothing
            Catch exGlobal As Exception
                MsgBox(exGlobal.Message & vbCrLf & exGlobal.StackTrace, MsgBoxStyle.Critical, "Exception SBOTOOLS")
            End Try
        End Sub

#End Region


#End Region

#Region "Liste des classes"

        Public Class Forms

            ''' <summary>
            ''' The key is the form UID returned by Load and the value is its clsSBOForms.
            ''' Hashtable.Add throws when a UID is registered twice.
            ''' </summary>
            Public Shared htForms As New Hashtable

            ''' <summary>
            ''' Ajoute un clsSBOForms à la collection des forms
            ''' </summary>
            ''' <param name="pForm"></param>
            ''' <param name="pAutoAddEvents"></param>
            ''' <remarks></remarks>
            Public Shared Sub Add(ByVal pForm As clsSBOForms, _
                        Optional ByVal pAutoAddEvents As Boolean = True, _
                        Optional ByVal pCFLAutoManaged As Boolean = False, _
                        Optional pAutoManageUserTable As String = "", _
                        Optional pAutoManageUserTableKeyField As String = "Code")

                Dim pFormUID = pForm.Load("")

                pForm.SBOForm = SBOTools.UI.SBOApp.Forms.Item(pFormUID)
                pForm.CFLAutoManaged = pCFLAutoManaged
                ' Gestion du AutoMAnage V2
                ' gestion automatique d'une table 
                If pAutoManageUserTable <> "" Then
                    ' "@", "[" and "]" are stripped, so "[@MYTABLE]" and "MYTABLE" name the same
                    ' table.
                    pForm.AutoManage = New clsSBOForms.clsAutoManage(pForm, _
                                                                     pAutoManageUserTable.Replace("@", "").Replace("[", "").Replace("]", ""), _
                                                                     pAutoManageUserTableKeyField)
                    pForm.AutoManaged = True
                End If

                ' The wrapper is stored only after SBOForm, CFLAutoManaged and AutoManage are set.
                ' The dispatchers look wrappers up here, so they never get one without its form
                ' object.
                htForms.Add(pFormUID, pForm)

                If pAutoAddEvents Then
                    ' This static table records each form type once, so a second form of the same
                    ' type adds no second filter.
                    Static SBOEventsTypesCounted As Hashtable = New Hashtable
                    Dim oTypeEx As Object = pForm.SBOForm.TypeEx
                    ' On compte les types d'events où l'on ajoute un filtre
                    ' pour ne voir que les events concernants les types de forms supportés par la classe idoine

                    If Not SBOEventsTypesCounted.ContainsKey(oTypeEx) Then
                        Dim sboFilters = SBOApp.GetFilter
                        ' A filter is added only when the collection already holds more than one
                        ' entry. The type is marked as counted either way and is never tried
                        ' again.
                        If sboFilters.Count > 1 Then
                            Dim oFilter = sboFilters.Add(BoEventTypes.et_ALL_EVENTS)

                            oFilter.AddEx(oTypeEx) ' Par défaut on prend tout ce qui est parent de l'objet assigné.
                            SBOApp.SetFilter(sboFilters)
                        End If
                        SBOEventsTypesCounted.Add(oTypeEx, oTypeEx)
                    End If
                End If

            End Sub

            ''' <summary>
            ''' A file name without a backslash is looked up under the application path. The static
            ''' counter is incremented before use, so the first generated UID ends in 2. For
            ''' example, FormType "MyForm" gives "MyForm2", then "MyForm3". An explicit pFormUID is
            ''' used as given but still advances the counter.
            ''' </summary>
            Public Shared Function LoadFromXML(ByVal pXMLFile As String, Optional ByVal pFormUID As String = "") As String
                Static iFormCounter As Integer = 1

                Dim oXmlDoc As XmlDocument = New XmlDocument
                ' With no resolver, external DTDs and entities are not fetched while loading.
                oXmlDoc.XmlResolver = Nothing
                Dim S_FormUID As String = pFormUID

                Dim XMLFile As String = pXMLFile
                If Not XMLFile.Contains("\") Then
                    XMLFile = AppPath(True) & XMLFile
                End If
                oXmlDoc.Load(XMLFile)
                oXmlDoc.InnerXml = StrCleanInnerXML(oXmlDoc.InnerXml.Replace("F:\Valdanor\IXVINOR\ZalteRen\Dev_VB.NET\Common Library\Images\", AppPath(True)), False)
                ' Gestion du unique de la form
                ' *** Définition du nom de l'item form ***
                '-----------------------------------------
                iFormCounter = iFormCounter + 1

                If S_FormUID = "" Then
                    S_FormUID = oXmlDoc.SelectSingleNode("/Application/forms/action/form/@FormType").Value & iFormCounter.ToString

                End If
                ' The uid in the file is always overwritten, so two loads of one file give two
                ' forms with different UIDs.
                oXmlDoc.SelectSingleNode("/Application/forms/action/form/@uid").Value = S_FormUID
                ' On assure une version unique de la form dans le client Sbo
                ' On s'assure le propre nom.
                ' A ce sujet :
                ' Il serait préférable de la préfixer du nom de ms module parent
                ' et de verifier son unicité et de la gérer.
                ' En effet deux import de la même form xml va créeer deux instances de cette form.

                FormXMLLoadSettings(My.Application.Info.ProductName, oXmlDoc, True, False, "")

                SBOApp.LoadBatchActions(StrCleanInnerXML(oXmlDoc.InnerXml, False))
                Return S_FormUID
            End Function

            ''' <summary>
            ''' This is a linear scan by index that stops at the first match. A form with no items
            ''' returns False.
            ''' </summary>
            Public Shared Function ExistsItem(ByVal pForm As SAPbouiCOM.Form, ByVal pItemUID As String) As Boolean

                Dim bExistsItem As Boolean = False

                Dim iCount As Integer = pForm.Items.Count()
                Dim i As Integer = 0
                While Not bExistsItem AndAlso i < iCount
                    bExistsItem = (pForm.Items.Item(i).UniqueID = pItemUID)
                    i += 1
                End While

                Return bExistsItem

            End Function

            ''' <summary>
            ''' CorrigeFormSize sets the "real" size of the form, last item/column should end the form.
            ''' </summary>
            ''' <param name="pForm">Form to resize</param>
            Public Shared Sub CorrigeFormSize(ByRef pForm As SAPbouiCOM.Form)
                Dim oXmlDoc As XmlDocument = New XmlDocument

                ' Update runs before GetAsXML so the XML reflects the current layout.
                pForm.Update()
                oXmlDoc.InnerXml = StrCleanInnerXML(pForm.GetAsXML, False)
                Dim endform = 0
                Dim rightform = 0
                ' Every child needs numeric type, top, height, left and width attributes, or the
                ' conversions throw. For example, an item with top 20 and height 15 ends at 35,
                ' and the largest end over all non-117 items becomes the height bound.
                For Each item As XmlNode In oXmlDoc.SelectSingleNode("/Application/forms/action/form/items/action").ChildNodes
                    ' pas besoin de la grille ici
                    If CType(item.Attributes("type").Value, Integer) <> 117 Then ' grid
                        Dim H As Integer = CType(item.Attributes("top").Value, Integer) + CType(item.Attributes("height").Value, Integer)
                        Dim W As Integer = CType(item.Attributes("left").Value, Integer) + CType(item.Attributes("width").Value, Integer)
                        If (endform < H) Then endform = H
                        If (rightform < W) Then rightform = W
                    End If
                Next

                ' verification éventuelle d'un changement
                If pForm.ClientHeight < endform Then pForm.MaxHeight = endform
                ' MaxHeight and MaxWidth are only raised when the client area is smaller than the
                ' content. They are never lowered here.
                If pForm.ClientWidth < rightform Then pForm.MaxWidth = rightform

            End Sub

            ''' <summary>
            '''  Resize a form with automatic change of the non visible part.
            ''' </summary>
            ''' <param name="pform"></param>
            ''' <param name="pHeight"></param>
            ''' <param name="pWidth"></param>
            ''' <remarks></remarks>
            Public Shared Sub Resize(ByVal pform As SAPbouiCOM.Form, ByVal pHeight As Integer, ByVal pWidth As Integer)
                ' give a value to pForm.Height or pForm.Width and does not changes the size of it visible part
                pform.MaxHeight = pform.ClientHeight
                ' The maximum size is pinned to the current client size before resizing.
                ' CorrigeFormSize then raises it again if items reach past it.
                pform.MaxWidth = pform.ClientWidth

                pform.Resize(CInt(pWidth), _
                             CInt(pHeight))

                CorrigeFormSize(pform)
            End Sub

        End Class

#Region "Class Menu"
        ''' <summary>
        ''' </summary>
        Partial Public Class Menus

            ''' <summary>
            ''' A null parent returns Nothing. The image is set only when a name is given.
            ''' </summary>
            Public Shared Function Add(ByVal pParentMenu As SAPbouiCOM.Menus, ByVal pMenuUID As String, ByVal pMenuString As String, ByVal pType As SAPbouiCOM.BoMenuType, Optional ByVal pPosition As Integer = 0, Optional ByVal pRemoveIfExists As Boolean = True, Optional ByVal pNoCheckIfExists As Boolean = False, Optional ByVal pImageName As String = "") As SAPbouiCOM.MenuItem
                If pParentMenu Is Nothing Then Return Nothing

                Dim Create As SAPbouiCOM.MenuCreationParams
                Create = SBOTools.UI.SBOApp.CreateObject(SAPbouiCOM.BoCreatableObjectType.cot_MenuCreationParams)
                Create.UniqueID = pMenuUID
                Create.String = pMenuString
                Create.Type = pType
                Create.Position = pPosition

                If pImageName <> String.Empty Then
                    Create.Image = pImageName
                End If

                Return AddEx(pParentMenu, Create, pRemoveIfExists, pNoCheckIfExists)
            End Function

            Public Shared Function AddEx(ByVal pParentMenu As SAPbouiCOM.Menus, ByVal pMenuItemParams As SAPbouiCOM.MenuCreationParams, Optional ByVal pRemoveIfExists As Boolean = True, Optional ByVal pNoCheckIfExists As Boolean = False) As SAPbouiCOM.MenuItem
                If pParentMenu Is Nothing Then Return Nothing

                Dim m As SAPbouiCOM.MenuItem
                Dim menuAlreadyExists = False
                ' With pNoCheckIfExists, AddEx is called even when the UID already exists.
                ' Otherwise, with pRemoveIfExists False, the existing entry is returned and the
                ' new parameters are ignored.
                If pNoCheckIfExists = False Then
                    menuAlreadyExists = Exists(pParentMenu, pMenuItemParams.UniqueID)

                End If
                If menuAlreadyExists Then
                    If pRemoveIfExists Then
                        RemoveEx(pParentMenu, pMenuItemParams.UniqueID)
                        menuAlreadyExists = False
                    End If
                End If
                ' couvre le cas d'erreur "Addition has failed  [66000-5]" pour les extensions du module customer equipement 
                If Not (menuAlreadyExists) Then
                    Try
                        m = pParentMenu.AddEx(pMenuItemParams)

                    Catch ex As Exception
                        ' Only this exact message triggers one retry, and a second failure
                        ' propagates. Other errors are rethrown with their original stack.
                        If ex.Message.Contains("Addition has failed  [66000-5]") Then
                            m = pParentMenu.AddEx(pMenuItemParams)
                        Else
                            Throw
                        End If
                    End Try
                Else
                    Return pParentMenu.Item(pMenuItemParams.UniqueID)
                End If

                Return m


            End Function

            Public Shared Sub RemoveIfExists(ByVal pParentMenu As SAPbouiCOM.Menus, ByVal pMenuUID As String)
                If pParentMenu Is Nothing Then Exit Sub

                If Exists(pParentMenu, pMenuUID) Then
                    RemoveEx(pParentMenu, pMenuUID)
                End If
            End Sub

            ''' <summary>
            ''' There is no Nothing check here, so the caller must pass a parent.
            ''' </summary>
            Public Shared Sub RemoveEx(ByVal pParentMenu As SAPbouiCOM.Menus, ByVal pMenuUID As String)
                pParentMenu.RemoveEx(pMenuUID)
            End Sub

            Public Shared Sub Remove(ByVal pParentMenu As SAPbouiCOM.Menus, ByVal pMenu As SAPbouiCOM.MenuItem)
                RemoveEx(pParentMenu, pMenu.UID)
            End Sub

            Public Shared Function Exists(ByVal pParentMenu As SAPbouiCOM.Menus, ByVal pMenuUID As String) As Boolean
                If pParentMenu Is Nothing Then Return False
                Return pParentMenu.Exists(pMenuUID)
            End Function
        End Class

#End Region


#End Region

    End Class
#End Region


End Class
