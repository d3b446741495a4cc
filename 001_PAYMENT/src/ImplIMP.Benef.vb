Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Xml.XPath
Imports System.Xml
Imports System.IO
Imports ADODB

Partial Public Class ImplIMP
    Inherits BASE
    '-----------------------------------------------------------------------
    'Implémentation des bénéficiaires / Traitement à partir d'un fichier xml
    '-----------------------------------------------------------------------
    Public Function ImplBenef(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByVal p_iConvRib As Integer, ByRef p_iNbOfCrea As Integer, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String, Optional ByVal p_strDeductBic As String = "N", Optional ByVal p_strReplace As String = "N", Optional ByVal p_iIBANStrict As Short = 0) As Boolean
        Dim l_hwdRptRejectFile As StreamWriter = Nothing
        Dim l_hwdRptSuccessFile As StreamWriter = Nothing
        Dim l_strXmlRec As New StringBuilder("", 8192)
        Dim l_objXmlRec As Object = Nothing
        Dim l_objNavXml As XPathNavigator = Nothing
        Dim l_lModeGenRej As Integer '-> indique le fait qu'il faut avoir tout ou rien
        Dim l_intI As Integer '-> NUMERO DE SECTION ex: Result_list(n)
        Dim l_intJ As Integer
        Dim l_objXmltDoc As SERVEROBRLib.FastXmlFile = Nothing
        Dim l_intNumRow As Integer = 0 '-> ce champ sert pour l'import
        Dim l_oConnBenef As New ADODB.Connection
        Dim l_cmdBenef As New ADODB.Command
        Dim l_bTraimentNormal As Boolean
        Dim l_oHashBenefValue As New Collections.Hashtable(50)
        Dim l_oHashBenefType As New Collections.Hashtable(50)
        Dim l_bIsRollBack As Boolean = False
        Dim l_ITransactInitialized As Integer = 0
        Dim l_oRecordSet As ADODB.Recordset = Nothing
        Dim l_msTemp As System.IO.MemoryStream = Nothing
        Dim l_utfenc As New System.Text.UTF8Encoding
        Dim l_oImplMandateMethodes As New MANDATS 'Implémentation/Création des mandats
        Dim l_objNodeMandate As XPathNavigator = Nothing

        ' The result stays True unless execution reaches the end of the Try block. False marks a
        ' completed run.
        ImplBenef = True
        Try
            l_hwdRptRejectFile = System.IO.File.CreateText(p_strRptRejectFile)
            l_hwdRptSuccessFile = System.IO.File.CreateText(p_strRptSuccessFile)
            l_hwdRptRejectFile.AutoFlush = True
            l_hwdRptSuccessFile.AutoFlush = True
            l_hwdRptRejectFile.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & "<" & "root" & ">")
            l_hwdRptSuccessFile.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & "<" & "root" & ">")
            l_objXmltDoc = New SERVEROBRLib.FastXmlFile
            l_objXmltDoc.SetDoc((p_strXmlFile))
            l_objXmlRec = (l_objXmltDoc.FirstXMLValue("beneficiary")) 'Récupére le premier bloc <beneficiary>
            Call InitCommand(l_cmdBenef, True)
            l_oConnBenef.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Call l_oConnBenef.Open(Dsn_Fi)
            Call InitConnection(l_oConnBenef)
            l_cmdBenef.ActiveConnection = l_oConnBenef
            l_lModeGenRej = m_GetModeRej(l_cmdBenef) '-> MODE REJET GENERIQUE
            'Si la gestion de rejet générique est activée, il faut créer l'en tete du fichier XML pour pouvoir y placer les enregistrements en erreurs
            If l_lModeGenRej = 1 Then
                ' In all-or-nothing mode the success report opens with a <modeglobal/> marker
                ' placed before any record.
                l_hwdRptSuccessFile.WriteLine("<" & "modeglobal" & "/" & ">")
            End If
            'Récupère le statut du contrôle BIC:
            'Contrôle la validité du code BIC du bénéficiaire : BUGS 6708
            l_cmdBenef.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=3 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"
            l_oRecordSet = l_cmdBenef.Execute()
            If Not l_oRecordSet.EOF Then
                If l_oRecordSet.Fields("STATUS").Value Then
                    m_iBicCtrl = 1
                Else
                    m_iBicCtrl = 0 'Valeur par défaut si non renseigné dans la table CTRLKEY
                End If
            Else
                m_iBicCtrl = 0 '/Valeur par défaut si non renseigné dans la table CTRLKEY
            End If
            l_oRecordSet.Close()
            l_oRecordSet = Nothing

            'Récupère le statut d'activite du contrôle de la combinaison BIC/IBAN BUGS 5900
            l_cmdBenef.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=4 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"
            l_oRecordSet = l_cmdBenef.Execute()
            If Not l_oRecordSet.EOF Then
                If l_oRecordSet.Fields("STATUS").Value Then
                    m_iCtrlCombiBicIban = 1
                Else
                    m_iCtrlCombiBicIban = 0 'Valeur par défaut si non renseigné dans la table CTRLKEY ALIMENTER CA LORS DE L'INSTALL POUR MASSMAILER
                End If
            Else
                m_iCtrlCombiBicIban = 0 'Valeur par défaut si non renseigné dans la table CTRLKEY
            End If
            l_oRecordSet.Close()
            l_oRecordSet = Nothing


            ' Contrôle la cohérence entre siren + IDBANQUE + CLE RIB-IBAN : BUGS 14949
            'Celui-ci conrôle la validité de l'ID BANQUE composé de la clé RIB vs la concatenation BIC + IBAN
            'NB : Seulement pour la France
            l_cmdBenef.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=5 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"
            l_oRecordSet = l_cmdBenef.Execute()
            If Not l_oRecordSet.EOF Then
                If l_oRecordSet.Fields("STATUS").Value Then
                    m_iCtrlIdBankCpteBenef = 1
                Else
                    m_iCtrlIdBankCpteBenef = 0 'Valeur par défaut si non renseigné dans la table CTRLKEY
                End If
            Else
                m_iCtrlIdBankCpteBenef = 0 '/Valeur par défaut si non renseigné dans la table CTRLKEY
            End If
            l_oRecordSet.Close()
            l_oRecordSet = Nothing

            'Récupère les options d'import
            'Options suite BUGS 6323
            If (String.Compare(p_strReplace, "Y") = 0) Then
                m_iImpBenefReplaceMode = 1
            End If
            'Options suite BUGS 6324
            If (String.Compare(p_strDeductBic, "Y") = 0) Then 'gestion du déduction du code bic...
                m_iDeductBic = 1
            End If
            'gestion du mode de contrôle l'IBAN
            m_iIBANStrict = p_iIBANStrict

            ' In all-or-nothing mode a single transaction spans every record. It is committed only
            ' after the loop, and only if no record was rejected. Otherwise each record opens its
            ' own transaction at the top of the loop.
            If l_lModeGenRej = 1 Then
                l_ITransactInitialized = l_oConnBenef.BeginTrans '-> Ouverture de la transa
            End If
            l_intI = 1 'on initialise le numéro de section contenu
            p_iNbOfCrea = 0
            p_iNbOfMod = 0
            p_iNbOfRej = 0
            l_objXmltDoc.XMLHeader().ToString()

            'Creation des bénéficiaires
            While Not String.IsNullOrEmpty(l_objXmlRec.ToString)
                If l_lModeGenRej <> 1 Then
                    l_ITransactInitialized = l_oConnBenef.BeginTrans()
                End If

                ' The flag is reset for every record, so a record that RecordBenef does not mark
                ' as processed is rolled back.
                l_bTraimentNormal = False
                l_intJ = 0
                ' Each <beneficiary> block is wrapped in an XML declaration and a
                ' <beneficiary_list> root so it parses as a standalone document. The mandate XPath
                ' below depends on that root name, so both must change together.
                l_strXmlRec.Append("<" & "?" & "xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?" & ">")
                l_strXmlRec.Append("<beneficiary_list>")
                l_strXmlRec.Append(l_objXmlRec.ToString)
                l_strXmlRec.Append("</beneficiary_list>")
                l_msTemp = New System.IO.MemoryStream(l_utfenc.GetBytes(l_strXmlRec.ToString), True)
                Dim l_docXml As New XPathDocument(l_msTemp)
                l_objNavXml = l_docXml.CreateNavigator()
                Try
                    m_GetBenefValue(l_oHashBenefValue, l_objNavXml, l_oHashBenefType)
                    Call RecordBenef(l_cmdBenef, l_hwdRptRejectFile, l_bTraimentNormal, l_intI, p_iConvRib, _
                                     l_oHashBenefValue, l_oHashBenefType, l_intJ, p_iNbOfCrea, p_iNbOfRej, p_iNbOfMod, l_intNumRow)
                    If (l_bTraimentNormal) Then
                        If l_lModeGenRej <> 1 Then
                            l_oConnBenef.CommitTrans()
                        End If
                        'Construction du rapport de succes : ajout de la variable l_intNumRow à la place de p_iNbOfCrea pour le bon log du num de la ligne en succès
                        'En effet l_intNumRow += 1 <> de p_iNbOfCrea += 1
                        m_GenXmlRptBenefSuccess(l_oHashBenefValue, l_hwdRptSuccessFile, l_intI, "", l_intNumRow, l_intJ)
                        'Post traitement : BUGS 11272
                        'Réactive la modif des benef
                        m_iImpBenefReplaceMode = 0
                    Else
                        If l_lModeGenRej <> 1 Then
                            l_oConnBenef.RollbackTrans()
                        End If
                        ' In all-or-nothing mode the first rejected record rolls back everything.
                        ' Creation and modification counts go back to zero, the rejection count is
                        ' kept, and the remaining blocks are never read.
                        If l_lModeGenRej = 1 Then 'ROLLBACK GENERAL EN CAS DE DETECTION D'UNE LIGNE EN ERREUR SI LA GESTION DE REJET GENERIQUE EST ACTIVEE
                            p_iNbOfCrea = 0
                            p_iNbOfMod = 0
                            l_oConnBenef.RollbackTrans()
                            l_bIsRollBack = True
                            Exit While
                        End If
                    End If
                    'Implémentation/Création des mandats
                    'Implementation des modes de paiement
                    Try
                        l_objNodeMandate = l_objNavXml.SelectSingleNode("/beneficiary_list/beneficiary/mandate_list")
                        If Not l_objNodeMandate Is Nothing Then
                            ' BENEF_NAME must be present in the hashtable. If it is missing,
                            ' ToString fails and the inner Catch only logs the error, so the
                            ' mandates are skipped.
                            l_oImplMandateMethodes.CurrentPayor = l_oHashBenefValue("BENEF_NAME").ToString
                            l_oImplMandateMethodes.CurrentRank = l_intI
                            l_oImplMandateMethodes.UserName = User_Name
                            l_oImplMandateMethodes.FullUserName = FullUser_Name
                            l_oImplMandateMethodes.EntityName = Entity_Name
                            l_oImplMandateMethodes.ImplImportMandate(l_hwdRptRejectFile, l_hwdRptSuccessFile, l_objNodeMandate, l_cmdBenef)
                            l_objNodeMandate = Nothing
                        End If
                    Catch ex As Exception
                        WriteEventLog("PAYMENT", ex.Message, 2)
                    End Try
                Catch ex As Exception
                    ' If writing the rejection report itself fails, the original exception message
                    ' still reaches the event log.
                    Try
                        m_BenefRptRej(l_objNavXml, l_hwdRptRejectFile, l_intI, "IDS_ERREUR_DE_R", ex.Message, p_iNbOfRej)
                    Catch
                        WriteEventLog("PAYMENT", ex.Message, 2)
                    End Try
                    If l_lModeGenRej <> 1 Then
                        l_oConnBenef.RollbackTrans()
                    End If
                    If l_lModeGenRej = 1 Then 'ROLLBACK GENERAL EN CAS DE DETECTION D'UNE LIGNE EN ERREUR SI LA GESTION DE REJET GENERIQUE EST ACTIVEE
                        p_iNbOfCrea = 0
                        p_iNbOfMod = 0
                        l_oConnBenef.RollbackTrans()
                        l_bIsRollBack = True
                        Exit While
                    End If
                End Try
                l_strXmlRec.Remove(0, l_strXmlRec.Length)
                l_objXmlRec = Nothing
                l_msTemp.Dispose()
                l_msTemp = Nothing
                l_objNavXml = Nothing
                l_objXmlRec = l_objXmltDoc.NextXMLValue()
                ' The section number is 1-based and advances for rejected records too, so report
                ' entries match the block's position in the file.
                l_intI = l_intI + 1 'Numéro de section du bloc concerné
            End While

            'Mise à jour du fichier xml de retour à vide
            l_hwdRptSuccessFile.WriteLine("</root>")
            l_hwdRptRejectFile.WriteLine("</root>")
            'fermeture du fichier et libération en mémoire
            l_hwdRptRejectFile.Close()
            l_hwdRptRejectFile.Dispose()
            l_hwdRptSuccessFile.Close()
            l_hwdRptSuccessFile.Dispose()

            'Sortie de la boucle while et pas de rollack prononcée
            If l_lModeGenRej = 1 Then
                If l_bIsRollBack = False Then
                    l_oConnBenef.CommitTrans() 'Atomicité de l'opération via commit
                End If
            End If
            'Traitement efffectué avec succes: Libération des ressources systèmes
            l_cmdBenef = Nothing
            l_oConnBenef.Close()
            l_oConnBenef = Nothing
            ImplBenef = False
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[14000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[14000]" & ex.Message)
            End If

        Finally
            FreeDbContext(l_oRecordSet, l_cmdBenef, l_oConnBenef, l_ITransactInitialized)
            If Not l_hwdRptRejectFile Is Nothing Then
                l_hwdRptRejectFile.Close()
                l_hwdRptRejectFile = Nothing
            End If
            If Not l_hwdRptSuccessFile Is Nothing Then
                l_hwdRptSuccessFile.Close()
                l_hwdRptSuccessFile = Nothing
            End If
            l_oHashBenefValue = Nothing
            l_oHashBenefType = Nothing
            l_objXmlRec = Nothing
            l_strXmlRec = Nothing
            If Not l_objXmltDoc Is Nothing Then
                l_objXmltDoc.CloseDoc()
            End If
            l_objXmltDoc = Nothing
            l_objNodeMandate = Nothing

        End Try
    End Function

    '------------------------------------------------------------------------
    'Implémentation des bénéficiaires / Traitement à partir d'un fichier RCD
    '------------------------------------------------------------------------
    Public Function ImplBenefFromRCD(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, _
                                ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String) As Boolean
        Dim l_hwdRptRejectFile As StreamWriter = Nothing
        Dim l_hwdRptSuccessFile As StreamWriter = Nothing
        Dim l_strXmlRec As New StringBuilder("", 8192)
        Dim l_objXmlRec As Object = Nothing
        Dim l_objNavXml As XPathNavigator = Nothing
        Dim l_intI As Integer '-> NUMERO DE SECTION ex: Result_list(n)
        Dim l_objXmltDoc As SERVEROBRLib.FastXmlFile = Nothing
        Dim l_oConnPrlv As New ADODB.Connection
        Dim l_cmdPrlv As New ADODB.Command
        Dim l_bTraimentNormal As Boolean
        Dim l_sIdMess As String = Nothing
        Dim l_sNumCpte As String = Nothing
        Dim l_oHashBenefValue As New Collections.Hashtable(50)
        Dim l_oHashBenefType As New Collections.Hashtable(50)
        Dim l_iTransactInitialized As Integer = 0
        Dim l_oRecordSet As ADODB.Recordset = Nothing
        Dim l_msTemp As System.IO.MemoryStream = Nothing
        Dim l_utfenc As New System.Text.UTF8Encoding
        Dim l_oLocalMan As XmlNamespaceManager = Nothing
        Dim l_sNameSpace As String = Nothing

        ' Same convention as ImplBenef: True until the whole run completes, then False.
        ImplBenefFromRCD = True
        Try
            'Autorisation de la modif des benef depuis le fichier RCD
            'L'activation de cette clé devient propre à la mise à jour des bénéficiaires par le modèle RCD
            'Par défaut en mode import, cette clé n'est pas activée, car par défaut notre import par défaut ne fait qu'une création et pas de mise à jour
            'L'integrateur devra explicitement spécifier que ce mode d'import est modification outre la création des nouveaux bénéficiaires ...
            'dans les paramètres de l'enivronnement : Virolib/apps/TRANSCOD//config/CONFIGUR.XML
            m_iCanUpdateBenefFromRCD = 1
            l_hwdRptRejectFile = System.IO.File.CreateText(p_strRptRejectFile)
            l_hwdRptSuccessFile = System.IO.File.CreateText(p_strRptSuccessFile)
            l_hwdRptRejectFile.AutoFlush = True
            l_hwdRptSuccessFile.AutoFlush = True
            l_hwdRptRejectFile.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & "<" & "root" & ">")
            l_hwdRptSuccessFile.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & "<" & "root" & ">")
            'Detection du namespace
            l_sNameSpace = m_GetNameSpace(p_strXmlFile)
            l_objXmltDoc = New SERVEROBRLib.FastXmlFile
            l_objXmltDoc.SetDoc(p_strXmlFile)
            Call InitCommand(l_cmdPrlv, True)
            l_oConnPrlv.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            Call l_oConnPrlv.Open(Dsn_Fi)
            Call InitConnection(l_oConnPrlv)
            l_cmdPrlv.ActiveConnection = l_oConnPrlv

            'Contrôle la validité du code BIC du bénéficiaire : BUGS 6708
            l_cmdPrlv.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=3 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"
            l_oRecordSet = l_cmdPrlv.Execute()
            If Not l_oRecordSet.EOF Then
                If l_oRecordSet.Fields("STATUS").Value Then
                    m_iBicCtrl = 1
                Else
                    m_iBicCtrl = 0 'Valeur par défaut si non renseigné dans la table CTRLKEY
                End If
            Else
                m_iBicCtrl = 0 '/Valeur par défaut si non renseigné dans la table CTRLKEY
            End If
            l_oRecordSet.Close()
            l_oRecordSet = Nothing

            'Récupère le statut d'activite du contrôle de la combinaison BIC/IBAN BUGS 5900
            l_cmdPrlv.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=4 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"
            l_oRecordSet = l_cmdPrlv.Execute()
            If Not l_oRecordSet.EOF Then
                If l_oRecordSet.Fields("STATUS").Value Then
                    m_iCtrlCombiBicIban = 1
                Else
                    m_iCtrlCombiBicIban = 0 'Valeur par défaut si non renseigné dans la table CTRLKEY ALIMENTER CA LORS DE L'INSTALL POUR MASSMAILER
                End If
            Else
                m_iCtrlCombiBicIban = 0 'Valeur par défaut si non renseigné dans la table CTRLKEY
            End If
            l_oRecordSet.Close()
            l_oRecordSet = Nothing

            ' Contrôle la cohérence entre siren + IDBANQUE + CLE RIB-IBAN : BUGS 14949
            'Celui-ci controle la validité de l'ID BANQUE composé de la clé RIB vs la concatenation BIC + IBAN
            'NB : Seulement pour la France
            l_cmdPrlv.CommandText = "SELECT STATUS FROM CTRLKEY WHERE IDKEY=5 AND VPNAME = '" & Replace(Entity_Name, "'", "''") & "'"
            l_oRecordSet = l_cmdPrlv.Execute()
            If Not l_oRecordSet.EOF Then
                If l_oRecordSet.Fields("STATUS").Value Then
                    m_iCtrlIdBankCpteBenef = 1
                Else
                    m_iCtrlIdBankCpteBenef = 0 'Valeur par défaut si non renseigné dans la table CTRLKEY
                End If
            Else
                m_iCtrlIdBankCpteBenef = 0 '/Valeur par défaut si non renseigné dans la table CTRLKEY
            End If
            l_oRecordSet.Close()
            l_oRecordSet = Nothing


            l_intI = 1 'on initialise le numéro de section contenu
            p_iNbOfMod = 0
            p_iNbOfRej = 0
            ' A file without any Assgnmt block is refused as not well formed before any database
            ' work starts.
            If m_RCDXmlLevelOk(l_objXmltDoc, l_sNameSpace & "Assgnmt") = True Then

                l_objXmlRec = (l_objXmltDoc.FirstXMLValue(l_sNameSpace & "Assgnmt")) 'Récupére le premier bloc <Assgnmt> </Assgnmt>
                If Not String.IsNullOrEmpty(l_objXmlRec.ToString) Then
                    l_strXmlRec.Append("<" & "?" & "xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?" & ">")
                    ' The Assgnmt fragment loses the namespace declaration of the original root,
                    ' so the rebuilt Document root declares the prefix again. The manager at 385
                    ' must bind the same prefix and URI, or the prefixed XPath queries match
                    ' nothing.
                    l_strXmlRec.Append("<" & l_sNameSpace & "Document" & If(String.IsNullOrEmpty(l_sNameSpace), "", " xmlns:" & l_sNameSpace.Substring(0, l_sNameSpace.IndexOf(":")) & "=""urn:iso:std:iso:20022:tech:xsd:acmt.02z.001.01:Report""") & ">")
                    l_strXmlRec.Append(l_objXmlRec.ToString)
                    l_strXmlRec.Append("</" & l_sNameSpace & "Document>")
                    l_msTemp = New System.IO.MemoryStream(l_utfenc.GetBytes(l_strXmlRec.ToString), True)
                    Dim l_docXml As New XPathDocument(l_msTemp)
                    l_objNavXml = l_docXml.CreateNavigator()
                    l_oLocalMan = New XmlNamespaceManager(l_objNavXml.NameTable)
                    If Not String.IsNullOrEmpty(l_sNameSpace) Then
                        l_oLocalMan.AddNamespace(l_sNameSpace.Substring(0, l_sNameSpace.IndexOf(":")), "urn:iso:std:iso:20022:tech:xsd:acmt.02z.001.01:Report")
                    End If
                    ' The message id and account number are read once from the first Assgnmt block
                    ' and shared by every Mod block that follows.
                    Call m_GetRCDFileInfo(l_objNavXml, l_sIdMess, l_sNumCpte, l_sNameSpace, l_oLocalMan)
                    l_strXmlRec.Remove(0, l_strXmlRec.Length)
                    l_objXmlRec = Nothing
                    l_msTemp.Dispose()
                    l_msTemp = Nothing
                    l_objNavXml = Nothing
                    ' Both the message id and the account number are required, and either one
                    ' missing raises ERROR6.
                    If Not String.IsNullOrEmpty(l_sIdMess) Then
                        If Not String.IsNullOrEmpty(l_sNumCpte) Then
                            'Mise à jour des bénéficiaires
                            If m_RCDXmlLevelOk(l_objXmltDoc, l_sNameSpace & "Mod") = True Then
                                l_objXmlRec = (l_objXmltDoc.FirstXMLValue(l_sNameSpace & "Mod")) 'Récupére le premier bloc <Mod> </Mod> c'est lui qui est annonciateur de la mise à jour des bénéficiaires
                                'Boucle sur la présence des attributs <Mod>....</Mod>
                                While Not String.IsNullOrEmpty(l_objXmlRec.ToString)
                                    ' Each Mod block gets its own transaction, since this path has
                                    ' no all-or-nothing mode.
                                    l_iTransactInitialized = l_oConnPrlv.BeginTrans()
                                    l_bTraimentNormal = False
                                    l_strXmlRec.Append("<" & "?" & "xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?" & ">")
                                    l_strXmlRec.Append("<" & l_sNameSpace & "Document" & If(String.IsNullOrEmpty(l_sNameSpace), "", " xmlns:" & l_sNameSpace.Substring(0, l_sNameSpace.IndexOf(":")) & "=""urn:iso:std:iso:20022:tech:xsd:acmt.02z.001.01:Report""") & ">")
                                    l_strXmlRec.Append(l_objXmlRec.ToString)
                                    l_strXmlRec.Append("</" & l_sNameSpace & "Document>")
                                    l_msTemp = New System.IO.MemoryStream(l_utfenc.GetBytes(l_strXmlRec.ToString), True)
                                    Dim l_docXmlMod As New XPathDocument(l_msTemp)
                                    l_objNavXml = l_docXmlMod.CreateNavigator()
                                    Try
                                        ' When no existing payee matches, this returns False and
                                        ' RecordBenef is not called. l_bTraimentNormal then stays
                                        ' False, the transaction is rolled back and no success
                                        ' line is written.
                                        If m_GetBenefValue(l_cmdPrlv, l_objNavXml, l_sIdMess, l_sNumCpte, _
                                                           l_oHashBenefValue, l_oHashBenefType, l_intI, l_hwdRptRejectFile, p_iNbOfRej, _
                                                           l_sNameSpace, l_oLocalMan) Then
                                            ' The RIB conversion flag, creation counter and row
                                            ' number are passed as constants, so this path only
                                            ' updates payees and never counts creations.
                                            Call RecordBenef(l_cmdPrlv, l_hwdRptRejectFile, l_bTraimentNormal, l_intI, _
                                                             0, l_oHashBenefValue, l_oHashBenefType, 2, 0, p_iNbOfRej, p_iNbOfMod, 0)
                                        End If
                                        If l_bTraimentNormal Then
                                            l_oConnPrlv.CommitTrans()
                                            'Construction du rapport de succes
                                            m_GenXmlRptBenefSuccess(l_oHashBenefValue, l_hwdRptSuccessFile, l_intI, "", 0, 2)
                                            'réactive la modif des benef
                                            m_iImpBenefReplaceMode = 0
                                        Else
                                            l_oConnPrlv.RollbackTrans()
                                        End If
                                    Catch ex As Exception
                                        Try
                                            m_BeneRcdfRptRej(l_objNavXml, l_hwdRptRejectFile, l_intI, "IDS_ERREUR_DE_R", ex.Message, p_iNbOfRej, _
                                                            l_sNameSpace, l_oLocalMan)
                                        Catch
                                            WriteEventLog("PAYMENT", ex.Message, 2)
                                        End Try
                                        l_oConnPrlv.RollbackTrans()
                                    End Try
                                    l_strXmlRec.Remove(0, l_strXmlRec.Length)
                                    l_objXmlRec = Nothing
                                    l_msTemp.Dispose()
                                    l_msTemp = Nothing
                                    l_objNavXml = Nothing
                                    l_objXmlRec = l_objXmltDoc.NextXMLValue()
                                    l_intI = l_intI + 1 'Numéro de section du bloc concerné
                                End While
                            Else
                                RaiseComException(ERROR1)
                            End If
                        Else
                            RaiseComException(ERROR6) 'Compte donneur d'ordre non renseigné
                        End If
                    Else
                        RaiseComException(ERROR6)
                    End If
                Else
                    RaiseComException(ERROR1)
                End If
            Else
                RaiseComException(ERROR1)
            End If

            ' The source document is closed here on the normal path, and in Finally otherwise.
            l_objXmltDoc.CloseDoc()
            l_objXmltDoc = Nothing
            'Mise à jour du fichier xml de retour à vide
            l_hwdRptSuccessFile.WriteLine("</root>")
            l_hwdRptRejectFile.WriteLine("</root>")
            'fermeture du fichier et libération en mémoire
            l_hwdRptRejectFile.Close()
            l_hwdRptRejectFile.Dispose()
            l_hwdRptSuccessFile.Close()
            l_hwdRptSuccessFile.Dispose()
            'Traitement efffectué avec succes: Libération des ressources systèmes
            l_cmdPrlv = Nothing
            l_oConnPrlv.Close()
            l_oConnPrlv = Nothing
            ImplBenefFromRCD = False
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                Call RaiseComException("[14100]" & ex.Message & "<!--" & ex.StackTrace & "-->") 'Implémente la facade com pour le Dll satellite
            Else
                Call RaiseComException("[14100]" & ex.Message)
            End If
        Finally
            FreeDbContext(l_oRecordSet, l_cmdPrlv, l_oConnPrlv, l_iTransactInitialized)
            If Not l_hwdRptRejectFile Is Nothing Then
                l_hwdRptRejectFile.Close()
                l_hwdRptRejectFile = Nothing
            End If
            If Not l_hwdRptSuccessFile Is Nothing Then
                l_hwdRptSuccessFile.Close()
                l_hwdRptSuccessFile = Nothing
            End If
            l_oHashBenefValue = Nothing
            l_oHashBenefType = Nothing
            l_objXmlRec = Nothing
            l_strXmlRec = Nothing
            If Not l_objXmltDoc Is Nothing Then
                l_objXmltDoc.CloseDoc()
            End If
            l_objXmltDoc = Nothing
            l_sIdMess = Nothing
            l_sNumCpte = Nothing
            l_sNameSpace = Nothing
            l_oLocalMan = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns False when the first block for the tag is Nothing or an empty string. Callers read
    ''' the first block again themselves after this check.
    ''' </summary>
    Private Function m_RCDXmlLevelOk(ByRef p_objXmltDoc As SERVEROBRLib.FastXmlFile, ByVal p_strXmlTag As String) As Boolean
        Dim l_bStatus As Boolean = True

        Dim l_objXml As Object = p_objXmltDoc.FirstXMLValue(p_strXmlTag)
        If l_objXml Is Nothing Then
            l_bStatus = False
        ElseIf String.IsNullOrEmpty(l_objXml.ToString()) Then
            l_bStatus = False
        End If
        l_objXml = Nothing

        Return l_bStatus
    End Function

    ''' <summary>
    ''' Fills the message id and account number from the first Assgnmt block. A missing MsgId makes
    ''' Value fail and surfaces as error 14101.
    ''' </summary>
    Private Sub m_GetRCDFileInfo(ByRef p_objNavXml As XPathNavigator, ByRef p_strIdMess As String, ByRef p_strNumCpte As String, ByVal p_strNameSpace As String, ByRef p_oMananger As XmlNamespaceManager)
        Dim l_objNodeIteratorFormat As XPathNodeIterator = Nothing
        Try
            l_objNodeIteratorFormat = p_objNavXml.Select("/" & p_strNameSpace & "Document/" & p_strNameSpace & "Assgnmt", p_oMananger)
            If l_objNodeIteratorFormat Is Nothing Then
                Return
            End If
            l_objNodeIteratorFormat.MoveNext()
            p_strIdMess = l_objNodeIteratorFormat.Current.SelectSingleNode(p_strNameSpace & "MsgId", p_oMananger).Value
            p_strNumCpte = GetTagValue(p_strNameSpace & "Assgne/" & p_strNameSpace & "Pty/" & _
                                                                      p_strNameSpace & "Id/" & _
                                                                      p_strNameSpace & "OrgId/" & _
                                                                      p_strNameSpace & "Othr/" & p_strNameSpace & "Id", _
                                                                      l_objNodeIteratorFormat.Current, p_oMananger)
            If String.IsNullOrEmpty(p_strNumCpte) Then
                Dim l_oRandom As New Random()
                p_strNumCpte = " " & l_oRandom.Next(l_oRandom.GetHashCode() And Integer.MaxValue).ToString()
                l_oRandom = Nothing
            End If
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[14101]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[14101]" & ex.Message)
            End If
        Finally
            l_objNodeIteratorFormat = Nothing
        End Try
    End Sub

    ' RECUPERE TOUTES LES BALISES DU BENEFICAIRE
    Private Function m_GetBenefValue(ByRef p_oCmd As ADODB.Command, ByRef p_objNavXml As XPathNavigator, ByVal p_strIdMess As String, _
                                     ByVal p_strNumCpte As String, ByRef p_oHashBenefValue As Hashtable, ByRef p_oHashBenefType As Hashtable, _
                                     ByVal p_intI As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByRef p_iNbOfRej As Integer, _
                                     ByVal p_strNameSpace As String, ByRef p_oManager As XmlNamespaceManager) As Boolean
        Dim l_objNodeIteratorFormat As XPathNodeIterator = Nothing
        Dim l_strLastUpdated As New StringBuilder("", 1024)
        Dim l_idBenef As String = ""
        Dim l_strDateModif As String = ""
        Dim l_strIban As String = ""
        Dim l_strDebName As String = ""
        m_GetBenefValue = False
        Try
            l_objNodeIteratorFormat = p_objNavXml.Select("/" & p_strNameSpace & "Document/" & p_strNameSpace & "Mod", p_oManager)
            If l_objNodeIteratorFormat Is Nothing Then
                RaiseComException(ERROR1)
                GoTo OkRecord
            End If
            l_objNodeIteratorFormat.MoveNext()
            'RECUPERE L'ID DU BENEF
            l_idBenef = l_objNodeIteratorFormat.Current.SelectSingleNode(p_strNameSpace & "Id", p_oManager).Value.Trim()
            'RECUPERE TOUTES LES AUTRES BALISES
            m_FormatRcdValue(l_objNodeIteratorFormat, p_oHashBenefValue, p_oHashBenefType, p_strNameSpace, p_oManager)
            'REFERENCE IBAN ANCIENNE VALEUR
            l_strIban = GetTagValue(p_strNameSpace & "OrgnlPtyAndAcctId/" & p_strNameSpace & "Acct/" & p_strNameSpace & "IBAN", _
                                    l_objNodeIteratorFormat.Current, p_oManager)
            'POUR AFFECTER L'IDCODE 
            If m_FindRcdBenefCode(p_oCmd, l_strIban, l_strDebName, p_intI, p_oHashBenefValue, p_hwdRptRejectFile, p_iNbOfRej, p_strIdMess, p_strNumCpte, l_idBenef) Then
                ' BENEF_NAME is overwritten with the name returned by the lookup before the
                ' hashtable reaches RecordBenef.
                p_oHashBenefValue("BENEF_NAME") = l_strDebName
                l_idBenef = l_objNodeIteratorFormat.Current.SelectSingleNode(p_strNameSpace & "Id", p_oManager).Value.Trim()
                ' The switching record is written on the command whose connection holds the
                ' transaction opened for this Mod block. It is therefore rolled back together with
                ' the beneficiary update when that update fails.
                l_strLastUpdated.Append("INSERT INTO BENEF_ASISR (IDMESS, NUMCPTE, IDMODIF, ORINAME, ORIBIC, ORIIBAN, MODNAME, MODBIC, MODIBAN, REFMANDAT, VPNAME, BENEF_NAME, DATE_TIME_REC, DATESIGN) VALUES (")
                ' The N prefix makes each value a Unicode literal, and quotes are doubled inside
                ' every value. VPNAME is written without the N prefix.
                l_strLastUpdated.Append("N'" & p_strIdMess.Replace("'", "''") & "',")
                l_strLastUpdated.Append("N'" & p_strNumCpte.Replace("'", "''") & "',")
                l_strLastUpdated.Append("N'" & l_idBenef.Replace("'", "''") & "',")
                l_strLastUpdated.Append("N'" & GetTagValue(p_strNameSpace & "OrgnlPtyAndAcctId/" & p_strNameSpace & "Pty/" & p_strNameSpace & "Nm", l_objNodeIteratorFormat.Current, p_oManager).Replace("'", "''") & "',")
                l_strLastUpdated.Append("N'" & GetTagValue(p_strNameSpace & "OrgnlPtyAndAcctId/" & p_strNameSpace & "Agt/" & p_strNameSpace & "FinInstnId/" & p_strNameSpace & "BICFI", l_objNodeIteratorFormat.Current, p_oManager).Replace("'", "''") & "',")
                l_strLastUpdated.Append("N'" & l_strIban.Replace("'", "''") & "',")
                ' BENEF_LABEL and BENEF_BIC_CODE must already be in the hashtable from
                ' m_FormatRcdValue. If either is missing, ToString fails and the error surfaces as
                ' 14102.
                l_strLastUpdated.Append("N'" & p_oHashBenefValue("BENEF_LABEL").ToString.Replace("'", "''") & "',")
                l_strLastUpdated.Append("N'" & p_oHashBenefValue("BENEF_BIC_CODE").ToString.Replace("'", "''") & "',")
                l_strLastUpdated.Append("N'" & GetTagValue(p_strNameSpace & "UpdtdPtyAndAcctId/" & p_strNameSpace & "Acct/" & p_strNameSpace & "IBAN", l_objNodeIteratorFormat.Current, p_oManager).Replace("'", "''") & "',")
                l_strLastUpdated.Append("N'" & GetTagValue(p_strNameSpace & "AcctSwtchngRef/" & p_strNameSpace & "AcctSwtchngId", l_objNodeIteratorFormat.Current, p_oManager).Replace("'", "''") & "',")
                l_strLastUpdated.Append("'" & Entity_Name.Replace("'", "''") & "',")
                ' {fn now()} is the ODBC escape for the current timestamp on the server.
                l_strLastUpdated.Append("N'" & l_strDebName.Replace("'", "''") & "',{fn now()},")
                l_strDateModif = GetTagValue(p_strNameSpace & "AcctSwtchngRef/" & p_strNameSpace & "DtOfSgntr", l_objNodeIteratorFormat.Current, p_oManager)
                If String.IsNullOrEmpty(l_strDateModif) Then
                    l_strLastUpdated.Append("null")
                Else
                    ' DtOfSgntr must be in yyyy-mm-dd form because the ODBC {ts} literal expects
                    ' yyyy-mm-dd hh:mm:ss. A midnight time is appended to the date.
                    l_strLastUpdated.Append("{ts '" & l_strDateModif.Replace("'", "''") & " 00:00:00'}")
                End If
                l_strLastUpdated.Append(")")
                p_oCmd.CommandText = l_strLastUpdated.ToString()
                l_strLastUpdated.Remove(0, l_strLastUpdated.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                l_objNodeIteratorFormat = Nothing 'coupe la connection avec le type Object
                GoTo OkRecord
            Else
                ' When the lookup fails the function returns False, and the caller then skips
                ' RecordBenef.
                Exit Function
            End If
OkRecord:
            m_GetBenefValue = True
            Exit Function
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[14102]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[14102]" & ex.Message)
            End If
        Finally
            l_objNodeIteratorFormat = Nothing
            l_strLastUpdated = Nothing
            l_idBenef = Nothing
            l_strDateModif = Nothing
            l_strIban = Nothing
            l_strDebName = Nothing
        End Try
    End Function

End Class
