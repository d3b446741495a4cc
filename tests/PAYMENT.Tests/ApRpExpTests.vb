' Jobs of AP (series, tasks, purges, runs), RP (objectives, schemas), EXPORTATION and TOOLS, reached
' through PAYMENT.PAYMENT as the host does. Rows that other parts or the asynchronous task runner
' write (pending transfers, batches, run states, mandates, objectives) are written here with plain SQL.
Public Class ApRpExpTests

    ''' <summary>
    ''' The entity is 8 characters: "R" and the last 7 digits of the clock ticks, zero-padded, so
    ''' ticks ending 0012345 give "R0012345". Each test instance has its own entity, and the Sql
    ''' helper puts it wherever a statement says 'E'.
    ''' </summary>
    Private ReadOnly m_strEntity As String = "R" & (DateTime.Now.Ticks Mod 10000000).ToString("0000000")
    ' Ids for tables without a generator, and categories no other test uses.
    Private ReadOnly m_iId As Integer = CInt(DateTime.Now.Ticks \ 10 Mod 100000000)

    ''' <summary>TestDb.Sql, 'E' standing for the test's entity.</summary>
    Private Function Sql(ParamArray p_arrSql() As String) As String
        ' Only the quoted token 'E' is replaced, so a value such as 'E1' is left as it is.
        ' m_strEntity holds no apostrophe, so nothing needs escaping. The tests read the result
        ' either as a query's single value or as the id an insert generated.
        Return TestDb.Sql(p_arrSql.Select(Function(s) s.Replace("'E'", "'" & m_strEntity & "'")).ToArray())
    End Function

    ''' <summary>
    ''' A selection of one item, in the form "x&amp;id=&lt;id&gt;", passed as NB_REF.
    ''' </summary>
    Private Shared Function Selected(ByVal p_strId As String) As Object
        Return Values("NB_REF", "x&id=" & p_strId)
    End Function

    <Fact>
    Public Sub SeriesAreViewedChangedAndOnlyInactiveOnesDeleted()
        Dim series As Object = NewHost(m_strEntity).AP().APSERIES()
        ' The id comes back as an object and is compared as text from here on.
        Dim id As String = series.CreateSerie(Values("APLABEL", "s1", "DATATYPE", "1", "APLEVEL", "0", "APSTATUS", "1", "IDCATLST", "11,12")).ToString()
        Assert.Equal(id, Tag(series.LstSeries("1", "10"), "id"))
        ' A call that succeeds is expected to return False. The new category list replaces the old
        ' one, so AP_CAT ends up holding 13 alone.
        Assert.False(series.ModSerie(Values("IDAP", id, "APLABEL", "s2", "DATATYPE", "2", "APLEVEL", "1", "RESTART", "1", "IDCATLST", "13"), 1S))
        Dim view As String = series.ViewSerie("MOD", id)
        ' ModSerie was given no APSTATUS and the view then reads status 0. That is why the series
        ' is made active again below, before the delete that must be refused.
        Assert.Equal({"s2", "2", "1", "0", "1"}, {Tag(view, "label"), Tag(view, "datatype"), Tag(view, "level"), Tag(view, "status"), Tag(view, "restart")})
        Assert.Equal("13", Sql("SELECT GROUP_CONCAT(IDCAT) FROM AP_CAT WHERE IDAP = " & id))

        Assert.False(series.ChgStatusSerie(Selected(id), 1))
        ' An active series is not deleted: the call still returns False, but the listing keeps the
        ' series with status 1.
        Assert.False(series.DelSerie(Selected(id)))
        Assert.Equal("1", Tag(series.LstSeries("1", "10"), "status"))
        series.ChgStatusSerie(Selected(id), 0)
        ' Once the series is inactive, the same delete removes it and the listing shows no id.
        series.DelSerie(Selected(id))
        Assert.Null(Tag(series.LstSeries("1", "10"), "id"))
    End Sub

    <Fact>
    Public Sub TasksArePlannedSortedChangedAndDeleted()
        Dim ap As Object = NewHost(m_strEntity).AP()
        Dim idAp As String = ap.APSERIES().CreateSerie(Values("APLABEL", "s", "DATATYPE", "1", "APLEVEL", "0")).ToString()
        Dim tasks As Object = ap.APTASK()
        ' A control task with a weekly calendar and the ctrlrpt setting. 05/05/2030 has the same
        ' day and month, so the checks do not depend on the date order.
        Dim idCtrl As String = tasks.CreateTask(Values("IDAP", idAp, "TASKRANK", "1", "TASKLABEL", "ctrl", "TASKTYPE", "2", "RUNTASK", "0",
                                                      "STARTDATE", "05/05/2030", "STARTHOUR", "10:30", "PERIOD", "1", "P1_WEEK", "2", "ctrlrpt", "1")).ToString()
        Dim idExp As String = tasks.CreateTask(Values("IDAP", idAp, "TASKRANK", "2", "TASKLABEL", "exp", "TASKTYPE", "5", "RUNTASK", "1")).ToString()
        Dim view As String = tasks.ViewTask("MODTASK", Values("IDAP", idAp, "IDTASK", idCtrl, "DATATYPE", "1", "APLEVEL", "0"))
        Assert.Equal({"05/05/2030", "10:30", "2", "1"}, {Tag(view, "startdate"), Tag(view, "starthour"), Tag(view, "p1_week"), Tag(view, "ctrlrpt")})
        ' The calendar keeps the date and the hour in one value, STARTDAYHOUR.
        Assert.Equal("2030-05-05 10:30:00", Sql("SELECT DATE_FORMAT(STARTDAYHOUR, '%Y-%m-%d %H:%i:%s') FROM AP_TASK_CAL WHERE IDTASK = " & idCtrl))

        ' Moving rank 1 down swaps the two tasks, so the export task is listed first.
        Assert.False(tasks.SortTask(idAp, "1", "DOWN"))
        Assert.Equal(idExp, Tag(tasks.LstTasks("1", "10", idAp), "id"))
        ' The task is changed to run without a calendar and with ctrlrpt 0. The view then reads 0,
        ' and AP_TASK_CAL loses the task's row.
        Assert.False(tasks.ModTask(Values("IDAP", idAp, "IDTASK", idCtrl, "TASKTYPE", "2", "RUNTASK", "1", "ctrlrpt", "0")))
        Assert.Equal("0", Tag(tasks.ViewTask("MODTASK", Values("IDAP", idAp, "IDTASK", idCtrl, "DATATYPE", "1", "APLEVEL", "0")), "ctrlrpt"))
        Assert.Equal("0", Sql("SELECT COUNT(*) FROM AP_TASK_CAL WHERE IDTASK = " & idCtrl))

        ' After the export task is deleted, the control task moves from position 2 to 1 and the
        ' count becomes 1.
        Assert.False(tasks.DelTask(Values("IDAP", idAp, "NB_REF", "x&id=" & idExp)))
        Dim lst As String = tasks.LstTasks("1", "10", idAp)
        Assert.Equal({idCtrl, "1", "1"}, {Tag(lst, "id"), Tag(lst, "taskpos"), Tag(lst, "numelmnt")})

        ' With a pool of one connection, a delete that fails (no series given) and one that is done
        ' each give their connection back.
        Dim onePoolTasks As Object = OnePoolHost(m_strEntity, "DelTask").AP().APTASK()
        ' IDAP is empty, so the call throws; ThrowsAny accepts any exception type.
        Assert.ThrowsAny(Of Exception)(Function() onePoolTasks.DelTask(Values("IDAP", "", "NB_REF", "x&id=" & idExp)))
        Assert.False(onePoolTasks.DelTask(Values("IDAP", idAp, "NB_REF", "x&id=" & idExp)))
        ' The same delete runs again on a task already gone and still returns False. It needs the
        ' pool's one connection, so it passes only if the previous call gave that connection back.
        Assert.False(onePoolTasks.DelTask(Values("IDAP", idAp, "NB_REF", "x&id=" & idExp)))
    End Sub

    <Fact>
    Public Sub TasksOfTypes10To12KeepTheirSettingsOnCreation()
        Dim ap As Object = NewHost(m_strEntity).AP()
        Dim idAp As String = ap.APSERIES().CreateSerie(Values("APLABEL", "s", "DATATYPE", "1", "APLEVEL", "0")).ToString()
        ' Types 10, 11 and 12, each with the setting it keeps. The type number also serves as the
        ' rank, so the three tasks have different ranks.
        For Each setting As String() In {({"10", "regrpoprpt"}), ({"11", "translatopfirpt"}), ({"12", "translatopcprpt"})}
            Dim idTask As String = ap.APTASK().CreateTask(Values("IDAP", idAp, "TASKRANK", setting(0), "TASKLABEL", "t", "TASKTYPE", setting(0), "RUNTASK", "1", setting(1), "1")).ToString()
            ' Each task's data row holds the setting's name and the value 1.
            Assert.Equal(setting(1) & " 1", Sql("SELECT CONCAT_WS(' ', DATANAME, TSHORT) FROM AP_TASK_DATA WHERE IDTASK = " & idTask))
        Next
    End Sub

    <Fact>
    Public Sub DeletingAllTasksKeepsTheOnesRemovedFromTheSelection()
        Dim ap As Object = NewHost(m_strEntity).AP()
        Dim idAp As String = ap.APSERIES().CreateSerie(Values("APLABEL", "s", "DATATYPE", "1", "APLEVEL", "0")).ToString()
        ' ToArray runs the creations at once, in rank order 1, 2 and 3.
        Dim ids() As String = {"1", "2", "3"}.Select(Function(r) ap.APTASK().CreateTask(Values("IDAP", idAp, "TASKRANK", r, "TASKLABEL", "t" & r, "TASKTYPE", "5", "RUNTASK", "1")).ToString()).ToArray()
        ' NB_REF_RQ lists every task and NB_REF_RMV takes the second back out. Only ids(1)
        ' remains, renumbered to position 1.
        Assert.False(ap.APTASK().DelTask(Values("IDAP", idAp, "NB_REF_ALL", "ALL", "NB_REF_RQ", String.Join(",", ids), "NB_REF_RMV", "x&id=" & ids(1))))
        Assert.Equal(ids(1) & " 1", Sql("SELECT GROUP_CONCAT(CONCAT(IDTASK, ' ', TASKPOS)) FROM AP_TASK WHERE IDAP = " & idAp))
    End Sub

    <Fact>
    Public Sub PurgesArePlannedChangedAndOnlyInactiveOnesDeleted()
        Dim purges As Object = NewHost(m_strEntity).AP().APPURGE()
        ' A purge planned with PERIOD 0. Its view shows the active status given on creation.
        Dim id As String = purges.CreatePurge(Values("APLABEL", "p", "DATATYPE", "2", "APSTATUS", "1", "IDCATLST", "21", "STARTDATE", "05/05/2030",
                                                    "STARTHOUR", "08:15", "PERIOD", "0", "P0_DAYS", "1", "trncreanum", "30", "trncreasel", "0")).ToString()
        Assert.Equal(id, Tag(purges.LstPurge("1", "10"), "id"))
        Dim view As String = purges.ViewPurge("MOD", id)
        Assert.Equal({"05/05/2030", "08:15", "30", "1"}, {Tag(view, "startdate"), Tag(view, "starthour"), Tag(view, "trncreanum"), Tag(view, "status")})

        ' The purge is changed without APSTATUS. The view then reads status 0 along with the new
        ' date, hour and trncreanum.
        Assert.False(purges.ModPurge(Values("IDAP", id, "DATATYPE", "2", "STARTDATE", "06/06/2030", "STARTHOUR", "09:00", "PERIOD", "0", "trncreanum", "60", "trncreasel", "1")))
        view = purges.ViewPurge("MOD", id)
        Assert.Equal({"06/06/2030", "09:00", "60", "0"}, {Tag(view, "startdate"), Tag(view, "starthour"), Tag(view, "trncreanum"), Tag(view, "status")})

        Assert.False(purges.ChgStatusPurge(Selected(id), 1))
        ' Deleting an active purge does nothing: it stays listed with status 1.
        purges.DelPurge(Selected(id))
        Assert.Equal("1", Tag(purges.LstPurge("1", "10"), "status"))
        purges.ChgStatusPurge(Selected(id), 0)
        ' Once the purge is inactive it is deleted, and no id is listed.
        Assert.False(purges.DelPurge(Selected(id)))
        Assert.Null(Tag(purges.LstPurge("1", "10"), "id"))
    End Sub

    <Fact>
    Public Sub ChangingOrDeletingAPurgeDeletesItsTaskCalendarAndData()
        Dim purges As Object = NewHost(m_strEntity).AP().APPURGE()
        ' One planning list serves both calls: Concat adds the label for creation and IDAP for the
        ' change.
        Dim planned() As String = {"DATATYPE", "2", "IDCATLST", "21", "STARTDATE", "05/05/2030", "STARTHOUR", "08:15", "PERIOD", "0", "P0_DAYS", "1", "trncreanum", "30", "trncreasel", "0"}
        Dim id As String = purges.CreatePurge(Values(planned.Concat({"APLABEL", "p"}).ToArray())).ToString()
        ' Creating a purge makes one task and one calendar row; both are read here directly.
        Dim idTask As String = Sql("SELECT IDTASK FROM AP_TASK WHERE IDAP = " & id)
        Dim idCal As String = Sql("SELECT IDCAL FROM AP_TASK_CAL WHERE IDTASK = " & idTask)
        Assert.False(purges.ModPurge(Values(planned.Concat({"IDAP", id}).ToArray())))
        ' The change may make a new calendar row, so both ids are kept, comma-separated, for the
        ' IN list below. A repeated id matches the same row and does no harm.
        idCal &= "," & Sql("SELECT IDCAL FROM AP_TASK_CAL WHERE IDTASK = " & idTask)

        Assert.False(purges.DelPurge(Selected(id)))
        ' Counts of the category, task, task data, calendar and calendar data rows, each expected
        ' to be 0.
        Assert.Equal("0 0 0 0 0", Sql("SELECT CONCAT_WS(' ', (SELECT COUNT(*) FROM AP_CAT WHERE IDAP = " & id & "), (SELECT COUNT(*) FROM AP_TASK WHERE IDAP = " & id & "), (SELECT COUNT(*) FROM AP_TASK_DATA WHERE IDTASK = " & idTask & "), " &
                                      "(SELECT COUNT(*) FROM AP_TASK_CAL WHERE IDTASK = " & idTask & "), (SELECT COUNT(*) FROM AP_TASK_CAL_DATA WHERE IDCAL IN (" & idCal & ")))"))
    End Sub

    <Fact>
    Public Sub PurgesAndSeriesOfAnotherEntityAreNotChanged()
        Dim ap As Object = NewHost(m_strEntity).AP()
        Dim idPurge As String = ap.APPURGE().CreatePurge(Values("APLABEL", "p", "DATATYPE", "2", "IDCATLST", "21", "STARTDATE", "05/05/2030", "STARTHOUR", "08:15", "PERIOD", "0", "trncreanum", "30", "trncreasel", "0")).ToString()
        Dim idSerie As String = ap.APSERIES().CreateSerie(Values("APLABEL", "s", "DATATYPE", "1", "APLEVEL", "0", "IDCATLST", "11")).ToString()
        ' Same digits with a different first letter, so this is another entity.
        Dim other As Object = NewHost("O" & m_strEntity.Substring(1)).AP()
        ' Changes made through the other entity throw, and the categories stay 21 and 11 as
        ' created.
        Assert.ThrowsAny(Of Exception)(Sub() other.APPURGE().ModPurge(Values("IDAP", idPurge, "DATATYPE", "2", "IDCATLST", "22", "STARTDATE", "06/06/2030", "STARTHOUR", "09:00", "PERIOD", "0", "trncreanum", "60", "trncreasel", "1")))
        Assert.ThrowsAny(Of Exception)(Sub() other.APSERIES().ModSerie(Values("IDAP", idSerie, "APLABEL", "s", "DATATYPE", "1", "APLEVEL", "0", "IDCATLST", "12"), 1S))
        Assert.Equal("21 11", Sql("SELECT CONCAT_WS(' ', (SELECT GROUP_CONCAT(IDCAT) FROM AP_CAT WHERE IDAP = " & idPurge & "), (SELECT GROUP_CONCAT(IDCAT) FROM AP_CAT WHERE IDAP = " & idSerie & "))"))
    End Sub

    <Fact>
    Public Sub RunAssociatesPendingTransfersWithTheirSeriesAndQueuesTheTasks()
        Dim ap As Object = NewHost(m_strEntity).AP()
        ' No other test uses category m_iId, so only the pending transfers below match this
        ' series.
        Dim idAp As String = ap.APSERIES().CreateSerie(Values("APLABEL", "run", "DATATYPE", "2", "APLEVEL", "0", "APSTATUS", "1", "IDCATLST", m_iId.ToString())).ToString()
        Dim idTask As String = ap.APTASK().CreateTask(Values("IDAP", idAp, "TASKRANK", "1", "TASKLABEL", "ctrl", "TASKTYPE", "2", "RUNTASK", "1")).ToString()
        ' Two pending transfers of one user in that category.
        Sql("INSERT INTO VIR_TMP (VPNAME,IDCAT,VIR_TYPE,VUNAME) VALUES ('E'," & m_iId & ",2,'u1'),('E'," & m_iId & ",2,'u1')")

        Dim run As Object = ap.APRUN()
        Dim nb As Integer = 0
        ' nb is passed by reference and comes back as 1: one batch holds both transfers.
        Assert.False(run.AssoBatchWithAp(nb))
        Assert.Equal(1, nb)
        Dim idBatch As String = Sql("SELECT IDBATCH FROM AP_EXEC WHERE IDAP = " & idAp)
        ' Both transfers carry the batch id, and the batch's import type is vdom.
        Assert.Equal("2 vdom", Sql("SELECT CONCAT(COUNT(*), ' ', MAX(PAYBATCH.IMPTYPE)) FROM VIR_TMP, PAYBATCH WHERE PAYBATCH.IDBATCH = VIR_TMP.IDBATCH AND VIR_TMP.IDBATCH = " & idBatch))

        Dim warning As String = Nothing
        ' warning is passed by reference and is expected to come back empty.
        Assert.False(run.RunApSeries("http://localhost:8080/pay", warning))
        Assert.Equal("", warning)
        ' The queued request names the batch, the task type and the task. It also carries the
        ' protocol, port and server name taken from the base address given to RunApSeries. The job
        ' belongs to u1, the transfers' user.
        Assert.Equal(":/APTFRFRS?IDBATCH=" & idBatch & "&TASKTYPE=2&IDTASK=" & idTask & "&TRANSPORT_PROTOCOL=http&SERVER_PORT=8080&SERVER_NAME=localhost u1",
                     Sql("SELECT CONCAT(HTTPREQUEST, ' ', VUNAME) FROM JOBASYNC WHERE VPNAME = 'E'"))
        Assert.Equal(idBatch, Tag(ap.APSERIES().LstHstSeries("1", "10"), "idbatch"))
        ' The run history shows the control task with s at 0.
        Dim hst As String = ap.APSERIES().EditHstSeries(idAp, idBatch, "1", "10")
        Assert.Equal({"ctrl", "0", idTask}, {Tag(hst, "label"), Tag(hst, "s"), Tag(hst, "idtask")})
    End Sub

    <Fact>
    Public Sub RunBatchesEachUsersTransfersApartAndOnlyOnce()
        Dim ap As Object = NewHost(m_strEntity).AP()
        ap.APSERIES().CreateSerie(Values("APLABEL", "run", "DATATYPE", "2", "APLEVEL", "0", "APSTATUS", "1", "IDCATLST", m_iId.ToString()))
        ' Two user names, each made unique by the entity.
        Dim u1 As String = "1" & m_strEntity, u2 As String = "2" & m_strEntity
        Dim pending As String = "INSERT INTO VIR_TMP (VPNAME,IDCAT,VIR_TYPE,VUNAME) VALUES ('E'," & m_iId & ",2,'{0}')"
        Sql(String.Format(pending, u1), String.Format(pending, u2))
        ap.APRUN().AssoBatchWithAp(0)
        ' A later run batches only the new transfer.
        Sql(String.Format(pending, u1))
        ap.APRUN().AssoBatchWithAp(0)
        ' Rows are ordered by user, then batch. u1 has two batches of one transfer each and u2 has
        ' one, so no transfer is batched twice.
        Assert.Equal(String.Format("{0}:{0} {0}:{0} {1}:{1}", u1, u2),
                     Sql("SELECT GROUP_CONCAT(CONCAT(B.VUNAME, ':', IFNULL((SELECT GROUP_CONCAT(V.VUNAME) FROM VIR_TMP V WHERE V.IDBATCH = B.IDBATCH), '')) ORDER BY B.VUNAME, B.IDBATCH SEPARATOR ' ') FROM PAYBATCH B WHERE B.VUNAME IN ('" & u1 & "','" & u2 & "')"))
    End Sub

    <Fact>
    Public Sub StoppedRunIsStoppedAndItsFailedTaskRestarted()
        Dim series As Object = NewHost(m_strEntity).AP().APSERIES()
        Dim idAp As String = series.CreateSerie(Values("APLABEL", "s", "DATATYPE", "1", "APLEVEL", "0", "APSTATUS", "1")).ToString()
        ' A run the task runner left waiting (AP_EXEC 5) on a failed task (history 3) of a held batch (3).
        Dim idBatch As String = Sql("INSERT INTO PAYBATCH (STATUS,IMPLEVEL) VALUES (3,0)")
        Sql("INSERT INTO AP_EXEC (IDAP,IDBATCH,STATUS,ISNOTIFSENT,ISLOCKBY) VALUES (" & idAp & "," & idBatch & ",5,0,0)",
            "INSERT INTO AP_EXEC_HST (IDAP,IDBATCH,IDTASK,TASKTYPE,LABEL,STATUS) VALUES (" & idAp & "," & idBatch & ",77,2,'ctrl',3)")
        Dim state As String = "SELECT CONCAT(E.STATUS, ' ', B.STATUS, ' ', H.STATUS) FROM AP_EXEC E, PAYBATCH B, AP_EXEC_HST H WHERE E.IDBATCH = B.IDBATCH AND H.IDBATCH = B.IDBATCH AND B.IDBATCH = " & idBatch

        ' Stopping sets the run to 7 and the batch to 2, and keeps the failed history row at 3.
        ' The batch's status history records 6 with the calling user.
        series.StopSerieNow(idAp, idBatch)
        Assert.Equal("7 2 3", Sql(state))
        Assert.Equal("6 tester", Sql("SELECT CONCAT(STATUS, ' ', STATUS_VUNAME) FROM STATUS_PAYBATCH WHERE IDBATCH = " & idBatch))

        ' Both rows are put back to the waiting and held states before the restart, since the stop
        ' changed them.
        Sql("UPDATE AP_EXEC SET STATUS = 5 WHERE IDBATCH = " & idBatch, "UPDATE PAYBATCH SET STATUS = 3 WHERE IDBATCH = " & idBatch)
        series.StartTaskNow(idAp, idBatch, "77")
        ' Restarting task 77 sets the run to 6, the batch to 1 and the history row to 0.
        Assert.Equal("6 1 0", Sql(state))
    End Sub

    <Fact>
    Public Sub PurgeRunDeletesWhatEachActivePurgeSelects()
        Dim ap As Object = NewHost(m_strEntity).AP()
        ' The start date is in the past, so each purge is due when the run checks it.
        Dim planned() As String = {"APSTATUS", "1", "STARTDATE", "01/01/2020", "STARTHOUR", "00:00", "PERIOD", "0"}
        ' Three purges: transfers of category m_iId, beneficiaries (DATATYPE 0) and mandates
        ' (DATATYPE 20).
        ap.APPURGE().CreatePurge(Values(planned.Concat({"APLABEL", "vir", "DATATYPE", "2", "IDCATLST", m_iId.ToString(), "trncreanum", "10", "trncreasel", "0"}).ToArray()))
        ap.APPURGE().CreatePurge(Values(planned.Concat({"APLABEL", "benef", "DATATYPE", "0", "benefinactnum", "5", "benefinactsel", "0"}).ToArray()))
        ap.APPURGE().CreatePurge(Values(planned.Concat({"APLABEL", "mandat", "DATATYPE", "20", "mandatinactnum", "5", "mandatinactsel", "0"}).ToArray()))
        ' Each kind gets an OLD row dated 2020 and a NEW one dated now. OTHERCAT is old but in
        ' another category, and USED is old but named by a transfer.
        Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDCAT,REFERENCE,REC_DATE) VALUES ('E',2,1," & m_iId & ",'OLD','2020-01-01'),('E',2,1," & m_iId & ",'NEW',NOW()),('E',2,1,1,'OTHERCAT','2020-01-01')",
            "INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,BENEF_NAME) VALUES ('E',1,1,'USED')",
            "INSERT INTO BENEF (VPNAME,BENEF_NAME) VALUES ('E','OLD'),('E','NEW'),('E','USED')",
            "INSERT INTO STATUS_BENEF (VPNAME,BENEF_NAME,STATUS,STATUS_DATE) VALUES ('E','OLD',0,'2020-01-01'),('E','NEW',0,NOW()),('E','USED',0,'2020-01-01')",
            "INSERT INTO MANDAT (VPNAME,REFERENCE,STATUS) VALUES ('E','OLD',5),('E','NEW',5)",
            "INSERT INTO MANDATHST (VPNAME,IDMANDAT,STATUS,DATE_TIME_CREA) SELECT VPNAME,IDMANDAT,5,IF(REFERENCE = 'OLD','2020-01-01',NOW()) FROM MANDAT WHERE VPNAME = 'E'")

        Dim run As Object = ap.APRUN()
        ' One run per level, each expected to return False.
        For Each level As String In {"VIR", "BENEF", "MANDAT"}
            Assert.False(run.RunApPurges(level))
        Next
        ' Only the old transfer of the purge's category is deleted. The check counts type 2 only,
        ' so the type 1 transfer naming USED does not appear.
        Assert.Equal("NEW,OTHERCAT", Sql("SELECT GROUP_CONCAT(REFERENCE ORDER BY REFERENCE) FROM VIR WHERE VIR_TYPE = 2 AND VPNAME = 'E'"))
        ' The old unused beneficiary is deleted, while USED, which a transfer names, stays.
        Assert.Equal("NEW,USED", Sql("SELECT GROUP_CONCAT(BENEF_NAME ORDER BY BENEF_NAME) FROM BENEF WHERE VPNAME = 'E'"))
        Assert.Equal("NEW", Sql("SELECT GROUP_CONCAT(REFERENCE) FROM MANDAT WHERE VPNAME = 'E'"))
    End Sub

    <Fact>
    Public Sub PurgeRunDeletesTheTransfersOfAnOldBatch()
        Dim ap As Object = NewHost(m_strEntity).AP()
        ap.APPURGE().CreatePurge(Values("APSTATUS", "1", "STARTDATE", "01/01/2020", "STARTHOUR", "00:00", "PERIOD", "0", "APLABEL", "vir", "DATATYPE", "2", "IDCATLST", m_iId.ToString(), "trncreanum", "10", "trncreasel", "0"))
        ' A batch with status 4 holding one old transfer of the purge's category.
        Dim idBatch As String = Sql("INSERT INTO PAYBATCH (STATUS,IMPLEVEL) VALUES (4,0)")
        Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDCAT,REC_DATE,IDBATCH) VALUES ('E',2,1," & m_iId & ",'2020-01-01'," & idBatch & ")")
        Assert.False(ap.APRUN().RunApPurges("VIR"))
        ' Both the batch and its transfer are gone, giving 0 and 0.
        Assert.Equal("0 0", Sql("SELECT CONCAT((SELECT COUNT(*) FROM PAYBATCH WHERE IDBATCH = " & idBatch & "), ' ', COUNT(*)) FROM VIR WHERE IDBATCH = " & idBatch))
    End Sub

    <Fact>
    Public Sub PaymentCentreGetsABatchPerSeriesWithWaitingOrders()
        Dim host As Object = NewHost(m_strEntity)
        Dim subsidiary As String = "S" & m_strEntity.Substring(1)
        ' 'E' becomes the test's entity, so that entity is a payment centre and the subsidiary
        ' names it as its centre. The subsidiary has one order with status 14 in the series'
        ' category.
        Sql("INSERT INTO ENTITE (VPNAME,IS_CP,NAME_CP) VALUES ('E',1,NULL),('" & subsidiary & "',0,'E')",
            "INSERT INTO ORDERPAYDATA (VPNAME,STATUS,IDCAT) VALUES ('" & subsidiary & "',14," & m_iId & ")")
        Dim idAp As String = host.AP().APSERIES().CreateSerie(Values("APLABEL", "cp", "DATATYPE", "7", "APLEVEL", "0", "APSTATUS", "1", "IDCATLST", m_iId.ToString())).ToString()

        Dim run As Object = host.AP().APRUN()
        Dim idBatch As String = Nothing
        ' idBatch is passed by reference and comes back as the batch the series' run was given.
        run.GenIdBatch(m_strEntity, "cpuser", idBatch)
        Assert.Equal(Sql("SELECT IDBATCH FROM AP_EXEC WHERE IDAP = " & idAp), idBatch)
        ' The batch has import type op, the user passed in, and status 0.
        Assert.Equal("op cpuser 0", Sql("SELECT CONCAT(IMPTYPE, ' ', VUNAME, ' ', STATUS) FROM PAYBATCH WHERE IDBATCH = " & idBatch))
        ' An entity that is no payment centre gets none.
        run.GenIdBatch(subsidiary, "u", idBatch)
        ' An entity that is not a payment centre gets an empty string, not Nothing.
        Assert.Equal("", idBatch)
    End Sub

    <Fact>
    Public Sub MandatesPastTheirTermAreClosedAndNotified()
        ' One mandate signed in 1971 and one signed now, both with status 1.
        Sql("INSERT INTO MANDAT (VPNAME,REFERENCE,STATUS,DATE_SIGN) VALUES ('E','RUM-OLD',1,'1971-01-01'),('E','RUM-NEW',1,NOW())")
        ' An empty collection that the run fills, keyed by entity.
        Dim notif As Object = Values()
        NewHost(m_strEntity).AP().APRUN().RunCloseMandat(600, 0, notif)
        Assert.Equal("RUM-OLD" & Environment.NewLine, notif.Item(m_strEntity))
        ' Only the old mandate is closed, to status 5 with last action 7. The new one keeps status
        ' 1; its NULL action is dropped by CONCAT_WS, leaving two words.
        Assert.Equal("RUM-NEW 1,RUM-OLD 5 7", Sql("SELECT GROUP_CONCAT(CONCAT_WS(' ', REFERENCE, STATUS, ID_LAST_ACTION) ORDER BY REFERENCE) FROM MANDAT WHERE VPNAME = 'E'"))
    End Sub

    <Fact>
    Public Sub PaymentFileIsSplitByEntityCategoryAndCurrency()
        ' The output file names are compared after this directory is cut off, hence the trailing
        ' separator.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), m_strEntity) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(dir)
        ' The template's placeholders: {0} is the category, {1} an optional affectation, {2} the
        ' currency and {3} the ordering customer.
        Dim payment As String = "<payment><general><transaction_category>{0}</transaction_category>{1}</general><transfer><currency>{2}</currency></transfer><parties><orderingcustomer_name>{3}</orderingcustomer_name></parties></payment>"
        Dim input As String = dir & "in.xml"
        ' Four payments: EUR, EUR affected to entity OTHER, USD, and EUR again.
        IO.File.WriteAllText(input, "<?xml version=""1.0"" encoding=""utf-8""?><payment_list origin_application=""ERP"" description=""d"">" &
                             String.Format(payment, "C1", "", "EUR", "X") & String.Format(payment, "C1", "<affectation><entity>OTHER</entity><user>bob</user></affectation>", "EUR", "X") &
                             String.Format(payment, "C1", "", "USD", "X") & String.Format(payment, "C1", "", "EUR", "X") & "</payment_list>")
        ' The importing entity is not a payment centre.
        Sql("INSERT INTO ENTITE (VPNAME,IS_CP) VALUES ('E',0)")

        Dim run As Object = NewHost(m_strEntity).AP().APRUN()
        ' The paths come back joined by "?". The two unaffected EUR payments share the first file,
        ' the affected one gets a file of its own, and USD is in the third.
        Dim files() As String = run.SplitXmlFile(dir, input, "NYNN", "").ToString().Split("?"c)
        Dim idFile As String = Sql("SELECT MAX(IDFILE) FROM PAYORIFILE WHERE FILENAME = '" & input & "'")
        ' Each name is cut from just after the directory up to its last "]", leaving the
        ' "[entity][user]" part.
        Assert.Equal({"[" & m_strEntity & "][tester]", "[OTHER][bob]", "[" & m_strEntity & "][tester]"}, files.Select(Function(f) f.Substring(dir.Length, f.LastIndexOf("]"c) + 1 - dir.Length)).ToArray())
        Dim first As New Xml.XmlDocument
        first.Load(files(0))
        ' The first file keeps the list's origin_application, gains the PAYORIFILE id as idfile,
        ' and holds the two EUR payments.
        Assert.Equal({"ERP", idFile, "2", "EUR"}, {first.DocumentElement.GetAttribute("origin_application"), first.DocumentElement.GetAttribute("idfile"),
                                                  first.SelectNodes("//payment").Count.ToString(), first.SelectSingleNode("//currency").InnerText})

        ' An order payment file must be ordered by the importing entity itself.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() run.SplitXmlFile(dir, input, "NNNN", "OP"))
        ' GetBaseException reaches the innermost exception, which carries this message.
        Assert.Contains("Ordering customer and Importing entity should be the same.", ex.GetBaseException().Message)
    End Sub

    <Fact>
    Public Sub PoolAndQuotaObjectivesAreCalculatedFromTheTransfers()
        ' Three objectives with consecutive ids; fresh has no pool or quota rows. m_iId is below
        ' 10^8, so an account id such as 999999991, built by appending a digit, still fits an
        ' Integer.
        Dim pool As Integer = m_iId, quota As Integer = m_iId + 1, fresh As Integer = m_iId + 2
        ' Payer P1 paid 100 through B1/C1 and 300 through B2/C2, 400 in all, in the reference
        ' currency EUR.
        Sql("INSERT INTO DEVISE_REF_WEB (VPNAME,DEVISE) VALUES ('E','EUR')",
            "INSERT INTO PROFIL_PAY (VPNAME,TYPETRANS,CATEGORIE,CODEAGENCE,FINAL_STATUS) VALUES ('E',1,1,'B1',4),('E',1,1,'B2',4)",
            "INSERT INTO VIR (VPNAME,VIR_TYPE,IDCAT,PAYEUR,BANKEMET,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,REC_DATE,STATUS) VALUES ('E',1,1,'P1','B1','C1',100,'EUR',NOW(),4),('E',1,1,'P1','B2','C2',300,'EUR',NOW(),4)",
            "INSERT INTO RP_OBJECTIF (IDOBJ,OBJ_TYPE,VIR_TYPE,DATE_INIT,VPNAME,MANUAL_INIT) VALUES (" & pool & ",1,1,'2020-01-01','E',0),(" & quota & ",2,1,'2020-01-01','E',0),(" & fresh & ",1,1,'2020-01-01','E',0)",
            "INSERT INTO RP_OBJECTIF_POOL (IDOBJ,IDCPTEPOOL,PAYEUR,BANQUE,CPTE,POURCENT) VALUES (" & pool & "," & pool & "1,'P1','B1','C1',60),(" & pool & "," & pool & "2,'P1','B2','C2',40)",
            "INSERT INTO RP_OBJECTIF_QUOTA (IDOBJ,IDCPTEQUOTA,PAYEUR,BANQUE,CPTE,EXPRESSION,HORIZON,QUOTA) VALUES (" & quota & "," & quota & "1,'P1','B1','C1',0,1,5),(" & quota & "," & quota & "2,'P1','B1','C1',1,1,1000)")
        ' Each run adds a job, so only the latest one is read, and its accounts are joined in
        ' IDCPTEPOOL order.
        Dim lastPool As String = "SELECT GROUP_CONCAT(CONCAT(ROUND(POURCENT), ' ', ROUND(TOTAL_CIBLE)) ORDER BY IDCPTEPOOL SEPARATOR '|') FROM RP_OBJECTIF_JOB_POOL WHERE IDJOB = (SELECT MAX(IDJOB) FROM RP_OBJECTIF_JOB WHERE IDOBJ = " & pool & ")"
        Dim lastQuota As String = "SELECT GROUP_CONCAT(ROUND(QUOTA) ORDER BY IDCPTEQUOTA SEPARATOR '|') FROM RP_OBJECTIF_JOB_QUOTA WHERE IDJOB = (SELECT MAX(IDJOB) FROM RP_OBJECTIF_JOB WHERE IDOBJ = " & quota & ")"

        Dim rp As Object = NewHost(m_strEntity).RP().RPObjectif()
        Assert.True(rp.RunPool(pool))
        ' 100 of 400 is 25% and 300 of 400 is 75%. The 60% and 40% targets of 400 give 240 and
        ' 160.
        Assert.Equal("25 240|75 160", Sql(lastPool))
        Assert.True(rp.RunQuota(quota))
        ' In account order, the EXPRESSION 0 row gives 1, the number of B1/C1 transfers, and the
        ' EXPRESSION 1 row gives 100, their amount.
        Assert.Equal("1|100", Sql(lastQuota))
        ' The daily task calculates only the objectives not yet calculated today.
        Assert.True(rp.RunObjectifTask())
        ' One job each: pool and quota were already calculated today and are skipped, while fresh
        ' is calculated once.
        Assert.Equal("1 1 1", Sql("SELECT GROUP_CONCAT(N ORDER BY IDOBJ SEPARATOR ' ') FROM (SELECT IDOBJ, COUNT(*) AS N FROM RP_OBJECTIF_JOB WHERE IDOBJ IN (" & pool & "," & quota & "," & fresh & ") GROUP BY IDOBJ) J"))
        Assert.True(rp.RunAllPools())
        ' Calculating all pools again gives the same figures.
        Assert.Equal("25 240|75 160", Sql(lastPool))
        Assert.True(rp.RunAllQuotas())
        Assert.Equal("1|100", Sql(lastQuota))
        ' Yesterday's job at noon is the base of the next run: its daily count is not carried into today,
        ' and its yearly count, which has yesterday morning's transfer, takes only the transfers after it
        ' (on the first day of a year, yesterday's job is of the year before: only today's).
        Dim carried As Integer = m_iId + 3
        ' Two transfers of 50 on C3, one now and one at 06:00 yesterday. The job at noon yesterday
        ' stored 1 for each quota row.
        Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,IDCAT,PAYEUR,BANKEMET,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,REC_DATE,STATUS) VALUES ('E',1,1,'P1','B1','C3',50,'EUR',NOW(),4),('E',1,1,'P1','B1','C3',50,'EUR',CURDATE() - INTERVAL 18 HOUR,4)",
            "INSERT INTO RP_OBJECTIF (IDOBJ,OBJ_TYPE,VIR_TYPE,DATE_INIT,VPNAME,MANUAL_INIT) VALUES (" & carried & ",2,1,'2020-01-01','E',0)",
            "INSERT INTO RP_OBJECTIF_QUOTA (IDOBJ,IDCPTEQUOTA,PAYEUR,BANQUE,CPTE,EXPRESSION,HORIZON,QUOTA) VALUES (" & carried & "," & carried & "1,'P1','B1','C3',0,5,5),(" & carried & "," & carried & "2,'P1','B1','C3',0,1,5)",
            "INSERT INTO RP_OBJECTIF_JOB (IDOBJ,DATE_JOB,FLAG) VALUES (" & carried & ",CURDATE() - INTERVAL 12 HOUR,0)",
            "INSERT INTO RP_OBJECTIF_JOB_QUOTA (IDJOB,IDCPTEQUOTA,QUOTA,QUOTA_PREV,DEVISE) VALUES (LAST_INSERT_ID()," & carried & "1,1,1,'EUR'),(LAST_INSERT_ID()," & carried & "2,1,1,'EUR')")
        Assert.True(rp.RunQuota(carried))
        ' The horizon 5 row counts only today's transfer, giving 1. The horizon 1 row adds today's
        ' transfer to its stored 1, giving 2, since the 06:00 transfer comes before the job.
        Assert.Equal(If(DateTime.Today.DayOfYear = 1, "1|1", "1|2"), Sql(lastQuota.Replace("IDOBJ = " & quota, "IDOBJ = " & carried)))
    End Sub

    <Fact>
    Public Sub QuotaIsRefusedForTransfersInACurrencyWithoutRate()
        Dim quota As Integer = m_iId
        Sql("INSERT INTO DEVISE_REF_WEB (VPNAME,DEVISE) VALUES ('E','EUR')",
            "INSERT INTO VIR (VPNAME,VIR_TYPE,IDCAT,PAYEUR,BANKEMET,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,REC_DATE,STATUS) VALUES ('E',1,1,'P1','B1','C1',100,'USD',NOW(),4)",
            "INSERT INTO RP_OBJECTIF (IDOBJ,OBJ_TYPE,VIR_TYPE,DATE_INIT,VPNAME,MANUAL_INIT) VALUES (" & quota & ",2,1,'2020-01-01','E',0)",
            "INSERT INTO RP_OBJECTIF_QUOTA (IDOBJ,IDCPTEQUOTA,PAYEUR,BANQUE,CPTE,EXPRESSION,HORIZON,QUOTA) VALUES (" & quota & "," & quota & "1,'P1','B1','C1',1,1,1000)")
        ' With a pool of one connection, the refused run rolls back and gives its connection back: the next is refused the same way.
        Dim host As Object = OnePoolHost(m_strEntity, "RunQuota")
        ' Record.Exception returns the exception instead of failing the test, so both runs happen
        ' before the row is deleted.
        Dim ex As Exception = Record.Exception(Sub() host.RP().RPObjectif().RunQuota(quota))
        Dim again As Exception = Record.Exception(Sub() host.RP().RPObjectif().RunQuota(quota))
        ' The objective is deleted before the asserts, so it does not remain when an assertion
        ' fails.
        Sql("DELETE FROM RP_OBJECTIF WHERE IDOBJ = " & quota)
        ' ex? gives Nothing when no exception was raised, and Contains then fails.
        Assert.Contains("Missing devise conversion for USD", ex?.GetBaseException().Message)
        Assert.Contains("Missing devise conversion for USD", again?.GetBaseException().Message)
    End Sub

    <Fact>
    Public Sub RunsOverAllObjectivesCalculateOnlyObjectivesOfTheirType()
        Dim pool As Integer = m_iId, quota As Integer = m_iId + 1
        Sql("INSERT INTO DEVISE_REF_WEB (VPNAME,DEVISE) VALUES ('E','EUR')",
            "INSERT INTO RP_OBJECTIF (IDOBJ,OBJ_TYPE,VIR_TYPE,DATE_INIT,VPNAME,MANUAL_INIT) VALUES (" & pool & ",1,1,'2020-01-01','E',0),(" & quota & ",2,1,'2020-01-01','E',0)")
        Dim rp As Object = NewHost(m_strEntity).RP().RPObjectif()
        ' No pool or quota rows are needed here; each run must take only the objectives of its own
        ' type.
        Assert.True(rp.RunAllPools())
        Assert.True(rp.RunAllQuotas())
        ' Each id appears once; a run that took both types would add a second job for one of them.
        Assert.Equal(pool & "," & quota, Sql("SELECT GROUP_CONCAT(IDOBJ ORDER BY IDOBJ) FROM RP_OBJECTIF_JOB WHERE IDOBJ IN (" & pool & "," & quota & ")"))
    End Sub

    <Fact>
    Public Sub SchemaIsSimulatedThenAppliedToTheBatchAwaitingAllocation()
        Dim idSch As Integer = m_iId, acct As String = "T" & m_strEntity
        ' A batch with status 6, waiting for allocation.
        Dim idBatch As String = Sql("INSERT INTO PAYBATCH (STATUS,IMPLEVEL) VALUES (6,0)")
        ' Two transfers wait with status 12 and REPARTI 0 on a transit account, in categories 5
        ' and 6. The schema's single rule sends category 5 to P1/B9/C9.
        Sql("INSERT INTO VIR_TMP (IDBATCH,VPNAME,STATUS,REPARTI,VIR_TYPE,AMOUNT,CURRENCY_AMOUNT,IDCAT,PAYEUR,ACCT_FROM) VALUES (" & idBatch & ",'E',12,0,1,100,'EUR',5,'P1','" & acct & "'),(" & idBatch & ",'E',12,0,1,50,'EUR',6,'P1','" & acct & "')",
            "INSERT INTO CPTE (COMPTE,AS_TRANSITION_CPTE,VPNAME) VALUES ('" & acct & "',1,'E')",
            "INSERT INTO DEVISE_REF_WEB (VPNAME,DEVISE) VALUES ('E','EUR')",
            "INSERT INTO RP_SCHEMA (IDSCH,VIR_TYPE,LIBELLE) VALUES (" & idSch & ",1,'by category')",
            "INSERT INTO RP_SCHEMA_REGLE (IDREG,IDSCH,REG_TYPE,RANK) VALUES (" & idSch & "," & idSch & ",1,1)",
            "INSERT INTO RP_SCHEMA_REGLE_AFF (IDAFF,IDREG,PAYEUR,BANQUE,CPTE,IDNUM) VALUES (1," & idSch & ",'P1','B9','C9',5)")
        Dim rows As String = "SELECT GROUP_CONCAT(CONCAT_WS(' ', STATUS, ACCT_FROM, BANKEMET) ORDER BY IDCAT SEPARATOR '|') FROM VIR_TMP WHERE IDBATCH = " & idBatch

        Dim rp As Object = NewHost(m_strEntity).RP().RPSchema()
        Dim xml As String = ""
        Assert.True(rp.RunSimulations(idSch.ToString(), idBatch, xml))
        ' Split on apostrophes, piece 5 is the third single-quoted value in the result, the
        ' account C9. One transfer of 100 is allocated.
        Assert.Equal({"by category", "1", "100", "C9"}, {Tag(xml, "libelle"), Tag(xml, "vir_rep"), Tag(xml, "mnt_rep"), xml.Split("'"c)(5)})
        ' Simulating changes no row.
        Assert.Equal("12 " & acct & "|12 " & acct, Sql(rows))

        xml = ""
        Assert.True(rp.RunSchema(idSch, idBatch, xml))
        Assert.Equal("1", Tag(xml, "vir_rep"))
        ' Category 5 is allocated with status 1 on C9 at B9. Category 6 goes to status 11 on the
        ' transit account; its bank is NULL, which CONCAT_WS leaves out.
        Assert.Equal("1 C9 B9|11 " & acct, Sql(rows))
        ' Nothing is left waiting for allocation in the batch now.
        xml = ""
        Assert.True(rp.RunSimulations(idSch.ToString(), idBatch, xml))
        ' The call still returns True, and the error is written into the XML.
        Assert.Contains("<error>[ 21002 ] No batch", xml)
    End Sub

    <Fact>
    Public Sub RuleWhoseAccountCannotBeReadIsReportedNotRun()
        Dim idSch As Integer = m_iId, acct As String = "T" & m_strEntity
        Dim idBatch As String = Sql("INSERT INTO PAYBATCH (STATUS,IMPLEVEL) VALUES (6,0)")
        ' A type 4 rule whose allocation gives only a payer.
        Sql("INSERT INTO VIR_TMP (IDBATCH,VPNAME,STATUS,REPARTI,VIR_TYPE,AMOUNT,CURRENCY_AMOUNT,PAYEUR,ACCT_FROM) VALUES (" & idBatch & ",'E',12,0,1,100,'EUR','P1','" & acct & "')",
            "INSERT INTO CPTE (COMPTE,AS_TRANSITION_CPTE,VPNAME) VALUES ('" & acct & "',1,'E')",
            "INSERT INTO DEVISE_REF_WEB (VPNAME,DEVISE) VALUES ('E','EUR')",
            "INSERT INTO RP_SCHEMA (IDSCH,VIR_TYPE,LIBELLE) VALUES (" & idSch & ",1,'by payer')",
            "INSERT INTO RP_SCHEMA_REGLE (IDREG,IDSCH,REG_TYPE,RANK) VALUES (" & idSch & "," & idSch & ",4,1)",
            "INSERT INTO RP_SCHEMA_REGLE_AFF (IDAFF,IDREG,PAYEUR) VALUES (1," & idSch & ",'P1')")
        Dim xml As String = ""
        Assert.True(NewHost(m_strEntity).RP().RPSchema().RunSimulations(idSch.ToString(), idBatch, xml))
        ' The error, 21001, is reported in the XML while the call returns True, and no allocation
        ' count is given.
        Assert.Contains("<error> [ 21001 ] ", xml)
        Assert.Null(Tag(xml, "vir_rep"))
    End Sub

    <Fact>
    Public Sub ExportModelsAreKeptAndTheIntermediateFileWrittenWithOne()
        Dim exp As Object = NewHost(m_strEntity).EXPORTATION()
        ' CreateModel returns 0 for a new model, 2 for a name already used and 1 for an empty
        ' name. The first model, made with YESBYUSER, is the default one.
        Assert.Equal(0, exp.CreateModel("mdt", "1", "-2", "701:724", "YESBYUSER"))
        Assert.Equal(2, exp.CreateModel("mdt", "1", "-2", "701"))
        Assert.Equal(1, exp.CreateModel("", "1", "-2", "701"))
        Dim pid As String = Sql("SELECT PID FROM PATTERNEXP WHERE DEFAULTPATTERN = 1 AND VPNAME = 'E'")
        ' The field ids are colon-separated. NOBYUSER clears the default flag, and the model's
        ' elements become the two listed, in XMLID order.
        exp.UpdateModel(pid, "701:723", "NOBYUSER")
        Assert.Equal("0 MANDAT.REFERENCE,MANDAT.PAYE", Sql("SELECT CONCAT(DEFAULTPATTERN, ' ', GROUP_CONCAT(FIELDNAME ORDER BY XMLID)) FROM PATTERNEXP, PATTERNEXPELMNT WHERE PATTERNEXPELMNT.PID = PATTERNEXP.PID AND PATTERNEXP.PID = " & pid & " GROUP BY DEFAULTPATTERN"))

        Sql("INSERT INTO MANDAT (VPNAME,REFERENCE,PAYE,STATUS) VALUES ('E','RUM-1','CRED',1)")
        Dim file As String = IO.Path.GetTempFileName()
        ' Each row's columns carry their field id in the i attribute.
        exp.GenIntermediateFile(file, Values("TYPETRANS", "-2", "model", pid))
        Dim doc As New Xml.XmlDocument
        doc.Load(file)
        Assert.Equal({"RUM-1", "CRED", "Test User"}, {doc.SelectSingleNode("//row/col[@i='701']").InnerText, doc.SelectSingleNode("//row/col[@i='723']").InnerText, doc.SelectSingleNode("//text[@i='6']").InnerText})

        ' An entity and a user whose names hold an apostrophe get the entity's beneficiaries.
        Dim entity As String = "O'" & m_strEntity.Substring(2)
        ' The entity is "O'" and six digits of the test's entity: eight characters with an
        ' apostrophe, and the user name holds one too.
        exp = NewHost(entity, "O'Brien").EXPORTATION()
        exp.CreateModel("ti", "1", "0", "187")
        ' This is written through TestDb.Sql with the apostrophe doubled, since the Sql helper
        ' only replaces 'E' and escapes nothing.
        TestDb.Sql("INSERT INTO BENEF (VPNAME,BENEF_NAME) VALUES ('" & entity.Replace("'", "''") & "','SUP1')")
        exp.GenIntermediateFile(file, Values("TYPETRANS", "0", "model", TestDb.Sql("SELECT PID FROM PATTERNEXP WHERE VPNAME = '" & entity.Replace("'", "''") & "'")))
        doc.Load(file)
        Assert.Equal("SUP1", doc.SelectSingleNode("//row/col[@i='187']")?.InnerText)

        ' Without a model the export configuration names the fields; an element without its type's flag (use for 3002) is left out.
        Dim conf As String = IO.Path.GetTempFileName()
        ' Element 1005 carries use="true" and 1001 does not. The file is handed over through
        ' ExpModExpField.
        IO.File.WriteAllText(conf, "<exp><Util><ref id=""1001""><![CDATA[r]]></ref><seq id=""1005"" use=""true""><![CDATA[s]]></seq></Util></exp>")
        Sql("INSERT INTO MDTEUTILSDD (VPNAME,REFERENCE,SEQ,DATEUTIL) VALUES ('E','MU-1','FRST',NOW())")
        exp = NewHost(m_strEntity).EXPORTATION()
        exp.ExpModExpField = conf
        exp.GenIntermediateFile(file, Values("TYPETRANS", "3002"))
        doc.Load(file)
        ' The SEQ value FRST is in column 1005, and there is no 1001 column.
        Assert.Equal({"FRST", Nothing}, {doc.SelectSingleNode("//row/col[@i='1005']")?.InnerText, doc.SelectSingleNode("//row/col[@i='1001']")?.InnerText})
    End Sub

    <Fact>
    Public Sub IntermediateFileListsTheDomesticTransfersToABeneficiary()
        Dim acct As String = "D" & m_strEntity
        ' A domestic transfer (type 2, status 4) from account "D" plus entity to SUP1.
        Dim id As String = Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDCAT,PAYEUR,ACCT_FROM,PAYE) VALUES ('E',2,4," & m_iId & ",'E','" & acct & "','SUP1')")
        ' A branch, the beneficiary, an active account open to the host's user, and a category of
        ' type 2.
        Sql("INSERT INTO SIGN_ENT (VPNAME) VALUES ('E')", "INSERT INTO AGENCE (CODEAGENCE) VALUES ('" & acct & "')", "INSERT INTO BENEF (VPNAME,BENEF_NAME) VALUES ('E','SUP1')",
            "INSERT INTO CPTE (COMPTE,CODEAGENCE,COMPTE_ACTIF,VPNAME) VALUES ('" & acct & "','" & acct & "',1,'E')", "INSERT INTO USCPT (COMPTE,VUNAME) VALUES ('" & acct & "','tester')",
            "INSERT INTO CAT_TRANS_PAY (IDCAT,TYPETRANS,VPNAME,LIBELLE) VALUES (" & m_iId & ",2,'E','cat')")
        Dim exp As Object = NewHost(m_strEntity).EXPORTATION()
        ' A model with field 2, which the file shows as the transfer id.
        exp.CreateModel("dom", "1", "2", "2")
        Dim file As String = IO.Path.GetTempFileName()
        exp.GenIntermediateFile(file, Values("TYPETRANS", "2", "model", Sql("SELECT PID FROM PATTERNEXP WHERE VPNAME = 'E'")))
        Dim doc As New Xml.XmlDocument
        doc.Load(file)
        Assert.Equal(id, doc.SelectSingleNode("//row/col[@i='2']")?.InnerText)

        ' On today's status date and an empty status list, only the transfer whose own status is dated today is listed.
        Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDCAT,PAYEUR,ACCT_FROM,PAYE) VALUES ('E',2,4," & m_iId & ",'E','" & acct & "','SUP1')", "INSERT INTO STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE) VALUES (" & id & ",4,NOW())")
        ' A second transfer is added without a status row, while the first gets a status dated
        ' now. With DATES 0 and an empty expstatus, only the first is listed.
        exp.GenIntermediateFile(file, Values("TYPETRANS", "2", "model", Sql("SELECT PID FROM PATTERNEXP WHERE VPNAME = 'E'"), "DATES", "0", "expstatus", ""))
        doc.Load(file)
        Assert.Equal({id}, doc.SelectNodes("//row/col[@i='2']").Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText).ToArray())

        ' A user whose name holds an apostrophe gets the domestic transfers and the transfers (type 6) of the accounts open to them.
        Dim idPr As String = Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,IDCAT,ACCT_FROM,PAYE,BENEF_NAME,IS_BENEF_NAME_TIERS_OCC) VALUES ('E',6,4," & m_iId + 1 & ",'" & acct & "','E','SUP1',0)")
        ' The apostrophe is doubled inside the SQL literal.
        Sql("INSERT INTO USCPT (COMPTE,VUNAME) VALUES ('" & acct & "','O''Brien')", "INSERT INTO CAT_TRANS_PAY (IDCAT,TYPETRANS,VPNAME,LIBELLE) VALUES (" & m_iId + 1 & ",6,'E','cat')")
        exp = NewHost(m_strEntity, "O'Brien").EXPORTATION()
        exp.GenIntermediateFile(file, Values("TYPETRANS", "2", "model", Sql("SELECT PID FROM PATTERNEXP WHERE VPNAME = 'E'")))
        doc.Load(file)
        ' Both domestic transfers are listed now, and the first node is the original one.
        Assert.Equal(id, doc.SelectSingleNode("//row/col[@i='2']")?.InnerText)
        exp.CreateModel("pr", "1", "6", "2")
        exp.GenIntermediateFile(file, Values("TYPETRANS", "6", "model", Sql("SELECT PID FROM PATTERNEXP WHERE TYPETRANS = 6 AND VPNAME = 'E'")))
        doc.Load(file)
        Assert.Equal(idPr, doc.SelectSingleNode("//row/col[@i='2']")?.InnerText)
    End Sub

    <Fact>
    Public Sub XuPreviewListsTheUsersManualTransfersWithTheirFlowCode()
        Dim acct As String = "X" & m_strEntity
        ' A transfer already in a batch (IDBATCH 1), which the preview does not list.
        Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,ACCT_FROM,IDCAT,AMOUNT,CURRENCY_AMOUNT,OP_DATE,REFERENCE,IDBATCH) VALUES ('E',1,4,'" & acct & "'," & m_iId & ",12.5,'EUR','2030-05-06','BATCHED',1)")
        Dim id As String = Sql("INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,ACCT_FROM,IDCAT,AMOUNT,CURRENCY_AMOUNT,OP_DATE,REFERENCE) VALUES ('E',1,4,'" & acct & "'," & m_iId & ",12.5,'EUR','2030-05-06','MANUAL')")
        Sql("INSERT INTO CPTE (COMPTE,COMPTE_ACTIF,VPNAME) VALUES ('" & acct & "',1,'E')", "INSERT INTO USCPT (COMPTE,VUNAME) VALUES ('" & acct & "','tester')",
            "INSERT INTO CAT_TRANS_PAY (IDCAT,TYPETRANS,VPNAME,LIBELLE) VALUES (" & m_iId & ",1,'E','cat')")
        Dim transco As String = IO.Path.GetTempFileName(), xu As String = IO.Path.GetTempFileName()
        ' The path is read from the process environment; Finally clears it so that no later test
        ' sees it.
        Environment.SetEnvironmentVariable("TRANSCODAGE_FILE", transco)
        Try
            ' The table lacks category m_iId, which makes the preview throw.
            IO.File.WriteAllText(transco, "<transcodage><table name=""CATTRNFLUX""><code in=""0""/></table></transcodage>")
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() NewHost(m_strEntity).EXPORTATION().GenXuPrevFile(xu, Values("TYPETRANS", "VTS")))
            Assert.Contains("Translation of Transaction category (" & m_iId & ") not found", ex.GetBaseException().Message)

            IO.File.WriteAllText(transco, "<transcodage><table name=""CATTRNFLUX""><code in=""" & m_iId & """ out=""FLUXA""/></table></transcodage>")
            NewHost(m_strEntity).EXPORTATION().GenXuPrevFile(xu, Values("TYPETRANS", "VTS"))
            ' Fixed columns: the account padded to 30, the flow code to 10, the amount with a
            ' comma and five decimals to 15, then the currency, the operation date 2030-05-06 as
            ' 06052030, the id padded to 35 and the reference padded to 10.
            Assert.Equal({acct.PadRight(30) & "FLUXA     " & "12,50000".PadRight(15) & "EUR06052030" & id.PadRight(35) & "MANUAL    "}, IO.File.ReadAllLines(xu))

            ' On today's creation and status dates, only the transfer whose own status is dated today is listed.
            Sql("UPDATE VIR SET REC_DATE = NOW() WHERE IDTRSVIR = " & id, "INSERT INTO STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE) VALUES (" & id & ",4,NOW())",
                "INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,ACCT_FROM,IDCAT,AMOUNT,CURRENCY_AMOUNT,OP_DATE,REFERENCE,REC_DATE) VALUES ('E',1,4,'" & acct & "'," & m_iId & ",12.5,'EUR','2030-05-06','OTHER',NOW())")
            ' The first transfer gets today's creation and status dates. OTHER is created today
            ' but has no status row, so it is not listed.
            NewHost(m_strEntity).EXPORTATION().GenXuPrevFile(xu, Values("TYPETRANS", "VTS", "DATECREA", "0", "DATES", "0", "expstatus", ""))
            Assert.Equal({acct.PadRight(30) & "FLUXA     " & "12,50000".PadRight(15) & "EUR06052030" & id.PadRight(35) & "MANUAL    "}, IO.File.ReadAllLines(xu))

            ' A remittance is listed when its profile groups its own type: here transfers (Vt) but not domestic transfers (Vd).
            Dim idRm As String = Sql("INSERT INTO REMISE (LIB_REMISE) VALUES ('RM')")
            ' One remittance holds a transfer (type 1, amount 1, category m_iId) and a domestic
            ' transfer (category m_iId + 1), both under one profile.
            Sql("INSERT INTO PROFIL_PAY (IDPROFIL,VPNAME,PROFORMNAME) VALUES (" & m_iId & ",'E','P" & m_iId & "')", "INSERT INTO CAT_TRANS_PAY (IDCAT,TYPETRANS,VPNAME,LIBELLE) VALUES (" & m_iId + 1 & ",2,'E','dom')",
                "INSERT INTO VIR (VPNAME,VIR_TYPE,STATUS,ACCT_FROM,IDCAT,AMOUNT,CURRENCY_AMOUNT,OP_DATE,IDREMISE,IDPROFIL) VALUES ('E',1,4,'" & acct & "'," & m_iId & ",1,'EUR','2030-05-06'," & idRm & "," & m_iId & "),('E',2,4,'" & acct & "'," & m_iId + 1 & ",1,'EUR','2030-05-06'," & idRm & "," & m_iId & ")")
            ' Only the Vt keys are set for the profile.
            SqlOn("payapp", "INSERT INTO PROFILE_VALUE (SERVICE_NAME,PROFILE_NAME,KEY_NAME,KEY_VALUE) VALUES ('','P" & m_iId & "','Vtsamedebitedaccount','YES'),('','P" & m_iId & "','Vtsameexecutiondate','YES'),('','P" & m_iId & "','Vtsamecurrency','YES')")
            IO.File.WriteAllText(transco, "<transcodage><table name=""CATTRNFLUX""><code in=""" & m_iId & """ out=""FLUXA""/><code in=""" & m_iId + 1 & """ out=""FLUXD""/></table></transcodage>")
            Dim exp As Object = NewHost(m_strEntity).EXPORTATION()
            exp.GenXuPrevFile(xu, Values("TYPETRANS", "RVTS"))
            ' One line, for the remittance: its id and label, the transfer's amount of 1 and flow
            ' code FLUXA.
            Assert.Equal({acct.PadRight(30) & "FLUXA     " & "1,00000".PadRight(15) & "EUR06052030" & idRm.PadRight(35) & "RM        "}, IO.File.ReadAllLines(xu))
            exp.GenXuPrevFile(xu, Values("TYPETRANS", "RVDOM"))
            ' The profile has no Vd keys, so nothing is listed.
            Assert.Empty(IO.File.ReadAllLines(xu))
        Finally
            Environment.SetEnvironmentVariable("TRANSCODAGE_FILE", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub MandateExternFileListsMandatesWithTheDebtorsIban()
        ' A mandate for debtor DEB1, signed on 2026-03-01, with creditor id FR12ZZZ123456.
        Dim id As String = Sql("INSERT INTO MANDAT (VPNAME,REFERENCE,PAYEUR,PAYE,STATUS,RECURRENCE,IDCREAN,DATE_SIGN) VALUES ('E','RUM-X','DEB1','CRED',1,0,'FR12ZZZ123456','2026-03-01')")
        Sql("INSERT INTO BENEF (VPNAME,BENEF_NAME,BENEF_BANK_COUNTRY,BENEF_RIB) VALUES ('E','DEB1','FR','30001007941234567890185')")
        Dim file As String = IO.Path.GetTempFileName()
        Dim exp As Object = NewHost(m_strEntity).EXPORTATION()
        exp.GenMdteExternFile(file, Values("FORMAT", "4", "TYPE", "MANDAT"))
        ' The expected line: "1" and 9 spaces; the creditor padded to 8; the reference to 35;
        ' FR12ZZZ followed by the rest of the creditor id, padded to 28; the debtor to 10; the
        ' IBAN (country, check digits, RIB) to 35; "1"; the signing date as 01032026; 35 spaces;
        ' then the reference, the national part of the creditor id and the mandate id, each padded
        ' to 35.
        Assert.Equal({"1" & Space(9) & "CRED    " & "RUM-X".PadRight(35) & "FR12ZZZ" & "123456".PadRight(28) & "DEB1      " & "FR7630001007941234567890185".PadRight(35) & "1" & "01032026" & Space(35) &
                      "RUM-X".PadRight(35) & "123456".PadRight(35) & id.PadRight(35)}, IO.File.ReadAllLines(file))
        ' A debtor's bank in a country such as GB puts the bank code of its BIC in the IBAN.
        Sql("UPDATE BENEF SET BENEF_BANK_COUNTRY = 'GB', BENEF_BIC_CODE = 'NWBKGB2L', BENEF_RIB = '60161331926819' WHERE VPNAME = 'E' AND BENEF_NAME = 'DEB1'")
        exp.GenMdteExternFile(file, Values("FORMAT", "4", "TYPE", "MANDAT"))
        ' The IBAN places the BIC's first four letters between the check digits and the account
        ' number.
        Assert.Contains("DEB1      GB29NWBK60161331926819 ", IO.File.ReadAllText(file))
        ' An unknown format throws.
        Assert.ThrowsAny(Of Exception)(Sub() exp.GenMdteExternFile(file, Values("FORMAT", "9", "TYPE", "MANDAT")))
    End Sub

    <Fact>
    Public Sub IbanKeyTakesTheCountryOfTheSecondBicFirst()
        Dim tools As Object = NewHost(m_strEntity).TOOLS()
        ' The key is 76 when it takes the country of the second BIC, its letters 5 and 6. When the
        ' second BIC is empty, the first BIC's country gives 36.
        Assert.Equal("76", tools.IBANKey("30001007941234567890185", "", "DEUTDEFF", "BDFEFRPP"))
        Assert.Equal("36", tools.IBANKey("30001007941234567890185", "", "DEUTDEFF", ""))
    End Sub

End Class
