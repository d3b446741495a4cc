Imports System.Text
Imports System.Xml

Partial Public Class ImplORDERPAY
    Inherits BASE

#Region "Modification des opérations de règlement par application"

    ''' <summary>
    ''' Modification des opérations de règlement par application 
    ''' </summary>
    ''' <param name="p_objValues">Tableau contenant les informations à modifier sur l'opération</param>
    ''' <param name="p_strFileData">Chemin du fichier xml contenant les informations sur l'opération définie dans le display file</param>
    Public Function ImplMdfOrderPay(ByRef p_objValues As REQUESTDATA, ByVal p_strFileData As String) As String

        ' Reads the field list from the display file, turns every qualifying field into a
        ' "FIELD=value" pair, and runs one UPDATE on ORDERPAYDATA for the request's IDTRS. The
        ' status update and the optional invoice creation run on the same command inside one
        ' transaction. The returned text is an <rpt> element holding one <item> per echoed field,
        ' followed by IDTRS.
        Dim l_sbResult As New StringBuilder("", 512)
        Dim l_sbQuery As New StringBuilder("", 1024)
        Dim l_sbQueryFields As New StringBuilder("", 512)
        Dim l_objFileXML As New XmlDocument
        Dim l_objNodeList As XmlNodeList

        Dim l_strInput As String
        Dim l_strOutput As String
        Dim l_strType As String
        Dim l_strRpt As String
        Dim l_strValue As String
        Dim l_strSetValue As String
        Dim l_strField As String

        Dim l_oConnection As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_objItem As XmlNode

        '-- Tab numbers
        Dim l_lngNbItem As Integer
        Dim l_lngIdx As Integer
        '-- Transaction Id 
        Dim l_lngDbContext As Integer = 0

        ' The result stays empty unless every step up to the end of the Try block succeeds.
        ImplMdfOrderPay = ""

        Try
            ' The <rpt> element is opened here and closed only on the success path, just before
            ' the text is returned.
            l_sbResult.Append("<rpt>")

            'Chargement du fichier de donnée XML
            l_objFileXML.Load(p_strFileData)

            'Récupération des champs 
            l_objNodeList = l_objFileXML.SelectNodes("/page/tab/fields/f/db")

            l_lngNbItem = l_objNodeList.Count
            l_lngIdx = 1

            ' The input, type and rpt attributes are read from each db node, and the v, rpt and pk
            ' attributes from its parent f node. If any of them is missing, SelectSingleNode
            ' returns Nothing and reading InnerText fails, which ends in error 16024.
            For Each l_objItem In l_objNodeList

                '----------------------------------------------------------------------------------
                '                          CHAMP XML INPUT
                '----------------------------------------------------------------------------------
                '- Ces champs seront présent dans l'objet REQUEST
                '----------------------------------------------------------------------------------

                '--Récupération du nom du champ HTML
                l_strInput = l_objItem.SelectSingleNode("@input").InnerText

                '--Récupération du type du champ
                l_strType = l_objItem.SelectSingleNode("@type").InnerText

                '--Récupération du nom du champ à retourner
                l_strRpt = l_objItem.SelectSingleNode("@rpt").InnerText

                '----------------------------------------------------------------------------------
                '                          CHAMP REQUEST SET
                '----------------------------------------------------------------------------------
                '- Ces champs ne seront pas présents dans l'objet REQUEST. Ils sont affectés 
                '  directement ou par un calcul effectué sur un ou plusieurs champs de l'objet
                '  REQUEST
                '----------------------------------------------------------------------------------

                '--Récupération du nom du champ DB
                l_strField = l_objItem.SelectSingleNode(".").InnerText

                '--Récupération du champ de la valeur à affecter 
                l_strSetValue = l_objItem.SelectSingleNode("./../@v").InnerText

                '--Récupération du repeat 
                l_strOutput = l_objItem.SelectSingleNode("./../@rpt").InnerText

                '--Récupération du PK 
                Dim l_strPk As String = l_objItem.SelectSingleNode("./../@pk").InnerText

                ' The value is reset for every field, so a value from the previous node is never
                ' carried into this one.
                l_strValue = ""

                ' Only non-key fields (pk exactly "0") go into the SET list, and REC_DATE,
                ' DATE_TIME_CREAT and RANDOM are left out even when they are not keys. The
                ' comparisons are case-sensitive, so "REC_date" would be updated.
                If String.Compare(l_strPk, "0") = 0 AndAlso String.Compare(l_strField, "REC_DATE") <> 0 AndAlso String.Compare(l_strField, "DATE_TIME_CREAT") <> 0 AndAlso String.Compare(l_strField, "RANDOM") <> 0 Then

                    ' When v is "0", the value does not come from the request. It is left to
                    ' m_SetHiddenValue, which is given the database field name.
                    If String.Compare(l_strSetValue, "0") = 0 Then
                        Call m_SetHiddenValue(l_strValue, l_strField, Nothing, "")
                    Else
                        ' A missing request key is stored back into the request as an empty
                        ' string. ToString can then run, and any later read of the same key also
                        ' sees "".
                        If p_objValues.Item(l_strInput) Is Nothing Then
                            p_objValues.Item(l_strInput) = ""
                        End If
                        l_strValue = p_objValues.Item(l_strInput).ToString
                        If String.Compare(l_strType, "DATE") = 0 Then
                            ' A DATE value goes through CStrToDate with the thread locale and "/"
                            ' as separator, and is rewritten month first. In a .NET custom format,
                            ' "/" is replaced by the current culture's date separator, so the
                            ' output separator follows the culture.
                            l_strValue = Me.CStrToDate(l_strValue, GetThreadLocale, "/").ToString("MM/dd/yyyy")
                        End If

                    End If

                    If String.Compare(l_strOutput, "1") = 0 Then
                        l_sbResult.Append("<item i=""" & l_strRpt & """><" & "![CDATA[")
                        l_sbResult.Append(p_objValues.Item(l_strRpt).ToString)
                        l_sbResult.Append("]" & "]></item>")
                    End If

                    ' FormatValue is called with the field type, and its result is appended after
                    ' "=" exactly as returned.
                    Me.FormatValue(l_strValue, l_strType)

                    '-- Le champ est du type "champ=valeur"
                    If l_sbQueryFields.Length > 0 Then
                        ' A comma goes in front of every pair except the first, giving "A=x,B=y".
                        l_sbQueryFields.Append(",")
                    End If
                    l_sbQueryFields.Append(l_strField)
                    l_sbQueryFields.Append("=")
                    l_sbQueryFields.Append(l_strValue)

                End If

                l_lngIdx += 1
            Next

            l_objFileXML = Nothing
            l_objNodeList = Nothing

            ' The database is opened only after the display file has been fully read, so a
            ' malformed file fails before any connection or transaction exists.
            InitCommand(l_oCmd, True)

            l_oConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_oConnection.Open(Dsn_Fi)

            InitConnection(l_oConnection)

            l_oCmd.ActiveConnection = l_oConnection

            ' The level returned by BeginTrans is kept for FreeDbContext on the error path. It is
            ' still 0 if the failure happens before this line.
            l_lngDbContext = l_oConnection.BeginTrans

            'Ecriture de la requete
            l_sbQuery.Append("UPDATE ORDERPAYDATA SET ")
            ' The SET text needs at least one qualifying field. If no node qualifies, nothing
            ' follows SET in the statement.
            l_sbQuery.Append(l_sbQueryFields.ToString)
            l_sbQuery.Append(" WHERE IDTRSVIR = ")
            ' CLng makes a non-numeric IDTRS fail before the statement is sent, and the number is
            ' written into the text unquoted.
            l_sbQuery.Append(CLng(p_objValues.Item("IDTRS")).ToString)

            l_oCmd.CommandText = l_sbQuery.ToString
            l_sbQuery.Remove(0, l_sbQuery.Length)
            l_oCmd.Execute()

            l_sbResult.Append("<item i=""IDTRS""><" & "![CDATA[")
            l_sbResult.Append(p_objValues.Item("IDTRS").ToString)
            l_sbResult.Append("]" & "]></item>")

            ' This runs on the same command and therefore inside the same transaction. The request
            ' must contain OBX_ACCOUNT, AMOUNT, CURRENCY and OP_DATE, because each is read with
            ' ToString.
            Call UpdateTableStatus(l_oCmd, p_objValues.Item("IDTRS").ToString, "1", Me.User_Name, Me.FullUser_Name, p_objValues.Item("OBX_ACCOUNT").ToString, p_objValues.Item("AMOUNT").ToString, p_objValues.Item("CURRENCY").ToString, p_objValues.Item("OP_DATE").ToString, "", "ORDERPAYSTATUS", "")


            '------------------------------------------------------------------------
            '   Création des factures liées aux ordres
            '------------------------------------------------------------------------
            If Not String.IsNullOrEmpty(p_objValues.Item("NBFACTURE").ToString) Then
                ' Invoices are created only when NBFACTURE is non-empty. m_CreateFact receives the
                ' raw IDTRS item, not its string form.
                Call m_CreateFact(p_objValues, l_oCmd, p_objValues.Item("IDTRS"))
            End If

            ' The commit comes after the update, the status row and the invoices have all
            ' succeeded on l_oCmd, so they are committed together.
            l_oConnection.CommitTrans()

            l_oCmd = Nothing
            l_oConnection.Close()
            l_oConnection = Nothing

            l_sbResult.Append("</rpt>")

            ImplMdfOrderPay = l_sbResult.ToString

        Catch ex As Exception

            l_objFileXML = Nothing
            l_objNodeList = Nothing

            ' FreeDbContext receives the command, the connection and the transaction level saved
            ' at BeginTrans.
            Call FreeDbContext(Nothing, l_oCmd, l_oConnection, l_lngDbContext)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                ' The code 16024 marks errors raised by this method.
                RaiseComException("[16024]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[16024]" & ex.Message)
            End If

        End Try

    End Function

#End Region

#Region "Retourne le nom d'une entité"
    ''' <summary>
    ''' Retourne le nom d'une entité
    ''' </summary>
    ''' <param name="p_strEntity">Entite commerciale à traiter</param>
    ''' <returns>Nom de l'entité</returns>
    Public Function ImplCPEntityName(ByVal p_strEntity As String, Optional ByRef p_oCmd As ADODB.Command = Nothing) As String

        ' Returns NAME_CP of the ENTITE row whose VPNAME is p_strEntity, or "" when no such row
        ' exists.
        Dim l_strResult As String = ""
        Dim l_sbQuery As New StringBuilder("", 256)
        Dim l_oConnection As New ADODB.Connection
        Dim l_rs As ADODB.Recordset = Nothing

        Dim bMonoFile As Boolean = False

        ImplCPEntityName = ""
        Try

            ' When CP_Type is 1, the current entity's own name is returned and the database is not
            ' queried.
            If Me.CP_Type = 1 Then
                ImplCPEntityName = Me.Entity_Name
                Exit Function
            End If

            ' A command passed in by the caller is used on the caller's connection and left open.
            ' Without one, bMonoFile records that this method opens the connection itself and must
            ' close it.
            If p_oCmd Is Nothing Then

                bMonoFile = True

                ' p_oCmd is ByRef, so the caller's variable holds the new command until it is set
                ' back to Nothing when the method finishes.
                p_oCmd = New ADODB.Command

                'Initialisation du context 
                InitCommand(p_oCmd, True)

                l_oConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                l_oConnection.Open(Dsn_Fi)

                InitConnection(l_oConnection)

                p_oCmd.ActiveConnection = l_oConnection
            End If

            '-- Création de la requete 

            l_sbQuery.Append("SELECT NAME_CP FROM ENTITE WHERE VPNAME = '")
            ' Single quotes in the entity name are doubled so the name stays inside the literal.
            l_sbQuery.Append(Replace(p_strEntity, "'", "''"))
            l_sbQuery.Append("'")

            p_oCmd.CommandText = l_sbQuery.ToString()
            l_rs = p_oCmd.Execute
            '-- Récupération du nom de l'entité 
            If Not l_rs.EOF Then
                l_strResult = l_rs.Fields("NAME_CP").Value.ToString()
            End If
            ' Only the recordset is closed here, which leaves a caller-supplied command ready for
            ' its next statement.
            l_rs.Close()
            l_rs = Nothing


            ' Ce test permet de déterminer si la fonction appelante gère un seul fichier sinon on appelle une table type
            If bMonoFile Then
                ' Only a command and connection this method created are released. A caller's
                ' command is returned untouched.
                p_oCmd = Nothing
                l_oConnection.Close()
                l_oConnection = Nothing
            End If

            l_sbQuery = Nothing
            ImplCPEntityName = l_strResult

        Catch ex As Exception

            l_sbQuery = Nothing
            Call FreeDbContext(l_rs, p_oCmd, l_oConnection, 0)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[16021]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[16021]" & ex.Message)
            End If

        End Try


    End Function
#End Region

#Region "Retourne le nom complet d'une entité"
    ''' <summary>
    ''' Retourne le nom complet d'une entité
    ''' </summary>
    ''' <param name="p_strEntity">Entite commerciale à traiter</param>
    ''' <returns>Nom de l'entité</returns>
    Public Function ImplCPFullEntityName(ByVal p_strEntity As String, Optional ByRef p_oCmd As ADODB.Command = Nothing) As String

        ' Returns the NOM of the entity that p_strEntity names in its NAME_CP, or "" when the join
        ' finds nothing.
        Dim l_strResult As String = ""
        Dim l_sbQuery As New StringBuilder("", 256)
        Dim l_oConnection As New ADODB.Connection
        Dim l_rs As ADODB.Recordset = Nothing

        Dim bMonoFile As Boolean = False

        ImplCPFullEntityName = ""
        Try

            ' When CP_Type is 1, FullEntity_Name is returned directly and no query is made.
            If Me.CP_Type = 1 Then
                ImplCPFullEntityName = Me.FullEntity_Name
                Exit Function
            End If

            If p_oCmd Is Nothing Then

                bMonoFile = True

                p_oCmd = New ADODB.Command

                'Initialisation du context 
                InitCommand(p_oCmd, True)

                l_oConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                l_oConnection.Open(Dsn_Fi)

                InitConnection(l_oConnection)

                p_oCmd.ActiveConnection = l_oConnection
            End If

            '-- Création de la requete 

            l_sbQuery.Append("SELECT E2.NOM FROM ENTITE E1, ENTITE E2 where  E1.NAME_CP = E2.VPNAME AND E1.VPNAME = '")
            ' The self-join reads the row for p_strEntity as E1 and the row named by its NAME_CP
            ' as E2. Example: entity A with NAME_CP = B returns B's NOM.
            l_sbQuery.Append(Replace(p_strEntity, "'", "''"))
            l_sbQuery.Append("'")

            p_oCmd.CommandText = l_sbQuery.ToString()
            l_rs = p_oCmd.Execute
            '-- Récupération du nom de l'entité 
            If Not l_rs.EOF Then
                l_strResult = l_rs.Fields("NOM").Value.ToString()
            End If
            l_rs.Close()
            l_rs = Nothing


            ' Ce test permet de déterminer si la fonction appelante gère un seul fichier sinon on appelle une table type
            If bMonoFile Then
                p_oCmd = Nothing
                l_oConnection.Close()
                l_oConnection = Nothing
            End If

            ImplCPFullEntityName = l_strResult

        Catch ex As Exception
            ' On error, only a command this method created is cleared. A caller's command keeps
            ' its value.
            If Not l_rs Is Nothing Then
                l_rs = Nothing
            End If

            If bMonoFile Then
                If Not p_oCmd Is Nothing Then
                    p_oCmd = Nothing
                End If
            End If

            ' Only the connection is passed to FreeDbContext here. When the caller supplied the
            ' command, this local connection was never opened.
            FreeDbContext(Nothing, Nothing, l_oConnection, 0)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                ' The code 16017 marks errors raised by this method.
                RaiseComException("[16017]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[16017]" & ex.Message)
            End If

        End Try


    End Function
#End Region

#Region "Retourne la liste des entités pour un compte propre"
    ''' <summary>
    ''' Retourne la liste des entités pour un compte propre
    ''' </summary>
    ''' <param name="p_strCurPage">Page courante</param>
    ''' <param name="p_strPageSize">Nombre de ligne par page</param>
    ''' <returns>Liste des entités pour un compte propre</returns>
    Public Function ImplLstApplicant(ByVal p_strCurPage As String, ByVal p_strPageSize As String, Optional ByRef p_oCmd As ADODB.Command = Nothing) As String

        ' Returns the pagination text from GetPagination, followed by an <lst> of rows (n =
        ' VPNAME, desc = NOM) for the entities whose NAME_CP is the current entity. It uses the
        ' caller's command when one is given, or otherwise its own connection.
        Dim MyReturn_Message As New StringBuilder("", 1024)
        Dim l_sbQuery As New StringBuilder("", 256)
        Dim l_sbCountQuery As New StringBuilder("", 256)
        Dim l_oConnection As New ADODB.Connection
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_arrData As Array
        Dim l_lngIdx As Integer
        Dim bMonoFile As Boolean = False
        ImplLstApplicant = ""
        Try

            If p_oCmd Is Nothing Then

                bMonoFile = True

                p_oCmd = New ADODB.Command

                'Initialisation du context 
                InitCommand(p_oCmd, True)

                l_oConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                l_oConnection.Open(Dsn_Fi)

                InitConnection(l_oConnection)

                p_oCmd.ActiveConnection = l_oConnection
            End If

            '-- Création de la requete 
            l_sbCountQuery.Append("select COUNT(*) AS NUMELMNT from ENTITE where ")
            l_sbCountQuery.Append(" NAME_CP = '")
            l_sbCountQuery.Append(Me.Entity_Name)
            l_sbCountQuery.Append("'")

            ' GetPagination receives the count query and the shared command before the list query
            ' is assigned to that command. Its output is placed before the list.
            MyReturn_Message.Append(GetPagination(p_strCurPage, p_strPageSize, l_sbCountQuery.ToString, p_oCmd, ""))

            l_sbQuery.Append("select VPNAME,NOM from ENTITE where ")
            l_sbQuery.Append(" NAME_CP = '")
            l_sbQuery.Append(Me.Entity_Name)
            l_sbQuery.Append("'")

            p_oCmd.CommandText = l_sbQuery.ToString
            l_rs = p_oCmd.Execute
            '-- Récupération des entités 
            If Not l_rs.EOF Then

                '-- Déplacement du curseur en fonction de la pagination 
                If Not String.IsNullOrEmpty(p_strCurPage) Then
                    ' Paging skips (page − 1) × size rows, then GetRows reads at most size rows.
                    ' Example: page 3 with size 20 skips 40 rows and returns rows 41 to 60. With
                    ' no page, reading starts at the first row, and the page size must still be
                    ' numeric.
                    l_rs.Move((CInt(p_strCurPage) - 1) * CInt(p_strPageSize))
                    ' GetRows returns a two-dimensional array indexed by field, then by row, so
                    ' GetLength(1) is the number of rows read.
                    l_arrData = l_rs.GetRows(CInt(p_strPageSize))
                Else
                    l_arrData = l_rs.GetRows(CInt(p_strPageSize))
                End If

                l_rs.Close()
                l_rs = Nothing

                ' Construction de la liste XML
                MyReturn_Message.Append("<lst>")

                For l_lngIdx = 0 To l_arrData.GetLength(1) - 1

                    MyReturn_Message.Append("<row>")
                    MyReturn_Message.Append("<n><" & "![CDATA[")
                    ' Index 0 is VPNAME and index 1 is NOM, in the order of the SELECT. Trim
                    ' removes padding from fixed-width values.
                    MyReturn_Message.Append(l_arrData.GetValue(0, l_lngIdx).ToString.Trim)
                    MyReturn_Message.Append("]" & "]></n>")
                    MyReturn_Message.Append("<desc><" & "![CDATA[")
                    MyReturn_Message.Append(l_arrData.GetValue(1, l_lngIdx).ToString.Trim)
                    MyReturn_Message.Append("]" & "]></desc>")
                    MyReturn_Message.Append("</row>")

                Next

                MyReturn_Message.Append("</lst>")

            Else
                ' When there are no rows, no <lst> element is written and only the pagination text
                ' is returned.
                l_rs.Close()
                l_rs = Nothing
            End If

            ' Ce test permet de déterminer si la fonction appelante gère un seul fichier sinon on appelle une table type
            If bMonoFile Then
                p_oCmd = Nothing
                l_oConnection.Close()
                l_oConnection = Nothing
            End If

            l_sbQuery = Nothing
            l_sbCountQuery = Nothing

            ImplLstApplicant = MyReturn_Message.ToString

        Catch ex As Exception

            l_sbQuery = Nothing
            l_sbCountQuery = Nothing
            MyReturn_Message = Nothing

            Call FreeDbContext(l_rs, p_oCmd, l_oConnection, 0)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                ' The code 16000 marks errors raised by this method.
                RaiseComException("[16000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[16000]" & ex.Message)
            End If

        End Try

    End Function
#End Region

#Region "Retourne la liste des catégories"
    ''' <summary>
    ''' Retourne la liste des catégories
    ''' </summary>
    ''' <returns>Liste des catégories</returns>
    Public Function ImplLstCat() As String
        ' Lists every category of the current entity whose TYPETRANS is 2, 3 or 4 as <row>
        ' elements holding id, desc and t inside <cat>. No paging is applied. An empty result
        ' returns "<cat></cat>".
        Dim MyReturn_Message As New StringBuilder("", 1024)
        Dim l_sbQuery As New StringBuilder("", 256)
        Dim l_oConnection As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_rs As ADODB.Recordset = Nothing

        ImplLstCat = ""
        Try

            'Initialisation du context 
            InitCommand(l_oCmd, True)

            l_oConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_oConnection.Open(Dsn_Fi)

            InitConnection(l_oConnection)

            l_oCmd.ActiveConnection = l_oConnection

            '-- Création de la requete 

            l_sbQuery.Append("select IDCAT,LIBELLE,TYPETRANS from CAT_TRANS_PAY where ")
            l_sbQuery.Append(" VPNAME = '")
            l_sbQuery.Append(Me.Entity_Name)
            l_sbQuery.Append("'")
            ' The same set of types, 2, 3 and 4, is used in ImplLstDefCatRule to find the label of
            ' a rule's corresponding category.
            l_sbQuery.Append(" AND TYPETRANS in (2,3,4)")
            l_oCmd.CommandText = l_sbQuery.ToString

            l_rs = l_oCmd.Execute

            '-- Récupération des catégories 

            MyReturn_Message.Append("<cat>")
            ' Every row is read in turn with MoveNext, so the output follows the database's row
            ' order.
            While Not l_rs.EOF
                MyReturn_Message.Append("<row>")
                MyReturn_Message.Append("<id>")
                MyReturn_Message.Append(l_rs.Fields("IDCAT").Value.ToString)
                MyReturn_Message.Append("</id>")
                MyReturn_Message.Append("<desc><" & "![CDATA[")
                MyReturn_Message.Append(l_rs.Fields("LIBELLE").Value.ToString)
                MyReturn_Message.Append("]" & "]></desc>")
                MyReturn_Message.Append("<t>")
                MyReturn_Message.Append(l_rs.Fields("TYPETRANS").Value.ToString)
                MyReturn_Message.Append("</t>")
                MyReturn_Message.Append("</row>")

                l_rs.MoveNext()
            End While
            MyReturn_Message.Append("</cat>")

            l_rs = Nothing
            l_oCmd = Nothing
            l_oConnection.Close()
            l_oConnection = Nothing
            l_sbQuery = Nothing

            'Retour des catégories
            ImplLstCat = MyReturn_Message.ToString

        Catch ex As Exception

            MyReturn_Message = Nothing
            l_sbQuery = Nothing
            Call FreeDbContext(l_rs, l_oCmd, l_oConnection, 0)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                ' The code 16001 marks errors raised by this method.
                RaiseComException("[16001]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[16001]" & ex.Message)
            End If

        End Try

    End Function
#End Region

#Region "Retourne la liste des types de catégories de bénéficiaires"
    ''' <summary>
    ''' Retourne la liste des types de catégories de bénéficiaires
    ''' </summary>
    ''' <param name="p_strCatName">identifiant de la catégorie</param>
    ''' <param name="p_strCurrentPage">Page courante</param>
    ''' <param name="p_strPageSize">Nombre de ligne par page</param>
    ''' <returns>Liste des types de catégories de bénéficiaires</returns>
    Public Function ImplLstDefCatRule(ByVal p_strCatName As String, ByVal p_strDefType As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String

        ' Lists the rules in ORDERPAYDEF of the given TYPE that belong to the current entity's
        ' type-7 category with label p_strCatName. The output is a <values> header, then the
        ' pagination text, then an <lstdef> page. Three statements share the same FROM and WHERE,
        ' one to count, one to list and one only encoded, so that their row sets agree.
        Dim l_sbResult As New StringBuilder("", 4096)
        Dim l_sbQuery As New StringBuilder("", 1024)
        Dim l_sbCountQuery As New StringBuilder("", 1024)
        Dim l_SbNbQuery As New StringBuilder("", 256)
        Dim l_oConnection As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_arrData As Array
        Dim l_lngIdx As Integer


        ImplLstDefCatRule = ""

        Try

            'Initialisation du context 
            InitCommand(l_oCmd, True)

            l_oConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_oConnection.Open(Dsn_Fi)

            InitConnection(l_oConnection)

            l_oCmd.ActiveConnection = l_oConnection

            '-- Création de la requete 
            l_sbQuery.Append("select ORDERPAYDEF.IDDEF, ORDERPAYDEF.IDCAT, ORDERPAYDEF.APPLICANT, ORDERPAYDEF.CURRENCY, ORDERPAYDEF.BKPAYEE, ORDERPAYDEF.IDCATCORRESP, ORDERPAYDEF.TYPE, C1.LIBELLE from CAT_TRANS_PAY,ORDERPAYDEF ")
            ' With the left join, a rule still appears when IDCATCORRESP does not point to a
            ' category of type 2, 3 or 4. Its label column is then NULL.
            l_sbQuery.Append(" LEFT OUTER JOIN CAT_TRANS_PAY C1 ON C1.TYPETRANS in (2,3,4) AND C1.IDCAT = ORDERPAYDEF.IDCATCORRESP")
            l_sbQuery.Append(" where CAT_TRANS_PAY.VPNAME = '")
            l_sbQuery.Append(Me.Entity_Name)
            l_sbQuery.Append("'")
            l_sbQuery.Append(" AND CAT_TRANS_PAY.TYPETRANS = 7")
            l_sbQuery.Append(" AND ORDERPAYDEF.TYPE = ")
            ' CLng makes a non-numeric rule type fail before any query runs, and the number is
            ' written into the text unquoted.
            l_sbQuery.Append(CLng(p_strDefType).ToString)
            l_sbQuery.Append(" AND CAT_TRANS_PAY.LIBELLE = N'")
            l_sbQuery.Append(p_strCatName.Replace("'", "''"))
            l_sbQuery.Append("'")
            ' The list is sorted by APPLICANT so that consecutive pages follow one order. The
            ' count query does not need this ordering.
            l_sbQuery.Append(" AND ORDERPAYDEF.IDCAT = CAT_TRANS_PAY.IDCAT ORDER BY ORDERPAYDEF.APPLICANT ASC")

            l_sbCountQuery.Append("select COUNT(*) AS NUMELMNT from CAT_TRANS_PAY,ORDERPAYDEF ")
            l_sbCountQuery.Append(" LEFT OUTER JOIN CAT_TRANS_PAY C1 ON C1.TYPETRANS in (2,3,4) AND C1.IDCAT = ORDERPAYDEF.IDCATCORRESP")
            l_sbCountQuery.Append(" where CAT_TRANS_PAY.VPNAME = '")
            l_sbCountQuery.Append(Me.Entity_Name)
            l_sbCountQuery.Append("'")
            l_sbCountQuery.Append(" AND CAT_TRANS_PAY.TYPETRANS = 7")
            l_sbCountQuery.Append(" AND ORDERPAYDEF.TYPE = ")
            l_sbCountQuery.Append(CLng(p_strDefType).ToString)
            l_sbCountQuery.Append(" AND CAT_TRANS_PAY.LIBELLE = N'")
            l_sbCountQuery.Append(p_strCatName.Replace("'", "''"))
            l_sbCountQuery.Append("'")
            l_sbCountQuery.Append(" AND ORDERPAYDEF.IDCAT = CAT_TRANS_PAY.IDCAT ")


            ' The three optional counts are echoed back as they were given, except nb_ref_all,
            ' which is trimmed. Each defaults to "".
            l_sbResult.Append("<values>")
            l_sbResult.Append("<nb_ref><" & "![CDATA[")
            l_sbResult.Append(p_strNbRef)
            l_sbResult.Append("]" & "]></nb_ref>")
            l_sbResult.Append("<nb_ref_rmv><" & "![CDATA[")
            l_sbResult.Append(p_strNbRefRmv)
            l_sbResult.Append("]" & "]></nb_ref_rmv>")
            l_sbResult.Append("<nb_ref_all><" & "![CDATA[")
            l_sbResult.Append(p_NbRefAll.Trim)
            l_sbResult.Append("]" & "]></nb_ref_all>")

            '----------------------------------------------------------------------------------
            '-- Cette requete permet uniquement de construire l'objet requete à envoyer tel
            '   qu'il sera traité dans le CICS
            '----------------------------------------------------------------------------------
            l_sbResult.Append("<nb_ref_rq><" & "![CDATA[")
            ' This statement selects only IDDEF and is never executed here. Only its text, encoded
            ' by TxtToBase64, is written into nb_ref_rq.
            l_SbNbQuery.Append("select ORDERPAYDEF.IDDEF from CAT_TRANS_PAY,ORDERPAYDEF ")
            l_SbNbQuery.Append(" LEFT OUTER JOIN CAT_TRANS_PAY C1 ON C1.TYPETRANS in (2,3,4) AND C1.IDCAT = ORDERPAYDEF.IDCATCORRESP")
            l_SbNbQuery.Append(" where CAT_TRANS_PAY.VPNAME = '")
            l_SbNbQuery.Append(Me.Entity_Name)
            l_SbNbQuery.Append("'")
            l_SbNbQuery.Append(" AND CAT_TRANS_PAY.TYPETRANS = 7")
            l_SbNbQuery.Append(" AND ORDERPAYDEF.TYPE = ")
            l_SbNbQuery.Append(CLng(p_strDefType).ToString)
            l_SbNbQuery.Append(" AND CAT_TRANS_PAY.LIBELLE = N'")
            l_SbNbQuery.Append(p_strCatName.Replace("'", "''"))
            l_SbNbQuery.Append("'")
            l_SbNbQuery.Append(" AND ORDERPAYDEF.IDCAT = CAT_TRANS_PAY.IDCAT ")
            l_sbResult.Append(TxtToBase64(l_SbNbQuery.ToString))
            l_sbResult.Append("]" & "]></nb_ref_rq>")

            l_sbResult.Append("</values>")

            ' The pagination text follows the </values> header and comes before the list.
            l_sbResult.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_sbCountQuery.ToString, l_oCmd, ""))

            l_oCmd.CommandText = l_sbQuery.ToString
            l_sbQuery.Remove(0, l_sbQuery.Length)
            l_rs = l_oCmd.Execute

            If Not l_rs.EOF Then

                '-- Déplacement du curseur en fonction de la pagination 
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    ' The paging works as in ImplLstApplicant: (page − 1) × size rows are skipped,
                    ' then at most size rows are read.
                    l_rs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    l_arrData = l_rs.GetRows(CInt(p_strPageSize))
                Else
                    l_arrData = l_rs.GetRows(CInt(p_strPageSize))
                End If

                l_rs.Close()
                l_rs = Nothing
                l_sbResult.Append("<lstdef>")

                ' Array indexes follow the SELECT order: 0 IDDEF, 1 IDCAT, 2 APPLICANT, 3
                ' CURRENCY, 4 BKPAYEE, 5 IDCATCORRESP, 6 TYPE and 7 C1.LIBELLE. A NULL comes back
                ' as DBNull, whose ToString gives "". An unset applicant or an unmatched label
                ' therefore appears as an empty element.
                For l_lngIdx = 0 To l_arrData.GetLength(1) - 1

                    l_sbResult.Append("<row id=""")
                    l_sbResult.Append(l_arrData.GetValue(0, l_lngIdx).ToString)
                    l_sbResult.Append(""">")
                    l_sbResult.Append("<idcat>")
                    l_sbResult.Append(l_arrData.GetValue(1, l_lngIdx).ToString)
                    l_sbResult.Append("</idcat>")
                    l_sbResult.Append("<app><" & "![CDATA[")
                    l_sbResult.Append(l_arrData.GetValue(2, l_lngIdx).ToString)
                    l_sbResult.Append("]" & "]></app>")
                    l_sbResult.Append("<cur>")
                    l_sbResult.Append(l_arrData.GetValue(3, l_lngIdx).ToString)
                    l_sbResult.Append("</cur>")
                    l_sbResult.Append("<pbp>")
                    l_sbResult.Append(l_arrData.GetValue(4, l_lngIdx).ToString)
                    l_sbResult.Append("</pbp>")
                    l_sbResult.Append("<idcatcorresp id=""")
                    l_sbResult.Append(l_arrData.GetValue(5, l_lngIdx).ToString)
                    l_sbResult.Append("""><" & "![CDATA[")
                    l_sbResult.Append(l_arrData.GetValue(7, l_lngIdx).ToString)
                    l_sbResult.Append("]" & "]></idcatcorresp>")
                    l_sbResult.Append("<t>")
                    l_sbResult.Append(l_arrData.GetValue(6, l_lngIdx).ToString)
                    l_sbResult.Append("</t>")
                    l_sbResult.Append("</row>")

                Next

                l_sbResult.Append("</lstdef>")

            Else
                ' With no matching rules, no <lstdef> element is written.
                l_rs = Nothing
            End If

            l_oCmd = Nothing
            l_oConnection.Close()
            l_oConnection = Nothing
            l_sbQuery = Nothing
            l_sbCountQuery = Nothing
            l_SbNbQuery = Nothing

            ImplLstDefCatRule = l_sbResult.ToString

        Catch ex As Exception

            l_sbResult = Nothing
            Call FreeDbContext(l_rs, l_oCmd, l_oConnection, 0)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                ' The code 16002 marks errors raised by this method.
                RaiseComException("[16002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[16002]" & ex.Message)
            End If

        End Try

    End Function
#End Region

#Region "Insertion d'une règle par défaut de type 1"
    ''' <summary>
    ''' Insertion d'une règle par défaut de type 1
    ''' </summary>
    ''' <param name="p_oCmd">Objet connection a la base de données</param>
    ''' <param name="p_objValues">Objet contenant les informations à insérer rentrées pas l'utilisateur</param>
    ''' <param name="p_lngIdCat">Objet contenant l'Id de la catégorie</param>
    Private Sub m_insertDefRuleType1(ByRef p_oCmd As ADODB.Command, _
                                     ByRef p_objValues As REQUESTDATA, _
                                     ByVal p_lngIdCat As Long)

        ' Saves one type-1 rule for every applicant and currency pair, each pointing to the
        ' category in "cattrans", by deleting any existing rule for that pair and then inserting a
        ' new one. Example: "A;B" and "EUR;USD" give 4 pairs and 8 statements. BKPAYEE is not in
        ' the insert's column list.
        Dim l_sbQueryBox As StringBuilder = New StringBuilder("", 512)
        Dim l_tabApp() As String
        Dim l_tabCpy() As String
        Dim l_lngApp, l_lngCpy As Integer

        Try

            ' Splitting on ";" turns an empty value, or a trailing ";", into an empty element.
            ' That element still produces a rule stored as N'' rather than NULL.
            l_tabApp = p_objValues.Item("applicant").ToString.Split(";")

            l_tabCpy = p_objValues.Item("currency").ToString.Split(";")

            For l_lngApp = 0 To l_tabApp.GetLength(0) - 1
                For l_lngCpy = 0 To l_tabCpy.GetLength(0) - 1

                    '-- Suppression de l'application si existente 

                    l_sbQueryBox.Append("delete from ORDERPAYDEF WHERE ")
                    l_sbQueryBox.Append("IDCAT = ")
                    l_sbQueryBox.Append(p_lngIdCat.ToString)
                    l_sbQueryBox.Append(" AND ")
                    l_sbQueryBox.Append("APPLICANT = N'")
                    l_sbQueryBox.Append(l_tabApp(l_lngApp).Replace("'", "''"))
                    l_sbQueryBox.Append("' AND ")
                    l_sbQueryBox.Append("CURRENCY = N'")
                    l_sbQueryBox.Append(l_tabCpy(l_lngCpy).Replace("'", "''"))
                    l_sbQueryBox.Append("' AND TYPE = 1")

                    p_oCmd.CommandText = l_sbQueryBox.ToString
                    l_sbQueryBox.Remove(0, l_sbQueryBox.Length)
                    ' adExecuteNoRecords tells ADO that the statement returns no rows, so no
                    ' recordset is built.
                    p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)


                    '-- Insertion de la requete 
                    l_sbQueryBox.Append("INSERT INTO ORDERPAYDEF (IDCAT,APPLICANT,CURRENCY,IDCATCORRESP,TYPE) values (")
                    l_sbQueryBox.Append(p_lngIdCat.ToString)
                    l_sbQueryBox.Append(",N'")
                    l_sbQueryBox.Append(l_tabApp(l_lngApp).Replace("'", "''"))
                    l_sbQueryBox.Append("',N'")
                    l_sbQueryBox.Append(l_tabCpy(l_lngCpy).Replace("'", "''"))
                    l_sbQueryBox.Append("',")
                    ' CLng runs again for every pair. A non-numeric "cattrans" fails here, after
                    ' the delete for the first pair has already run on p_oCmd.
                    l_sbQueryBox.Append(CLng(p_objValues.Item("cattrans")).ToString)
                    l_sbQueryBox.Append(",1)")

                    p_oCmd.CommandText = l_sbQueryBox.ToString
                    l_sbQueryBox.Remove(0, l_sbQueryBox.Length)
                    p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                Next
            Next

            l_sbQueryBox = Nothing

        Catch ex As Exception

            ' The command belongs to the caller, so on error only the builder is released here.
            l_sbQueryBox = Nothing

            If WriteStackTrace = False Then
                WriteStackTrace = True
                ' The code 16005 marks errors raised by this method.
                RaiseComException("[16005]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[16005]" & ex.Message)
            End If

        End Try

    End Sub
#End Region


End Class
