' Fills the three linked search-tree combo boxes (main type, engine equipment and body equipment)
' from the client database. Each method takes a mode value: sbaCleanAndLock empties and disables
' its box, sbaIncludeAll rebuilds it from an SQL query over zuordnung keyed by the selections in
' the boxes above it, and any other value only writes the log lines. Because the queries read the
' selected items of cbHersteller, cbHaupttyp and cbMotorAv, a box higher up must hold a selection
' before a lower box is rebuilt. The shared flags gFormFocusLost, gAutoOpenListbox,
' GetVehicleDataSemaphor and cbNavigationByKey decide whether a result with several rows drops its
' list open. Rows 0 and 1 of the AV filter list narrow the engine and body codes.
Imports dorsario.utility
Imports dorsario.Database
Imports dorsario.Entities

Partial Public Class BradalinMainForm
    Inherits System.Windows.Forms.Form
    Implements IMessageFilter

    ''' <summary>
    ''' Rebuilds the main-type box for the selected manufacturer. Only the haupttyp argument picks
    ''' the mode; hersteller appears only in the log lines.
    ''' </summary>
    Private Sub SuchbaumAuswahlHaupttyp(ByVal hersteller As Object, ByVal haupttyp As Object, Optional ByVal supressAutoOpen As Boolean = False, Optional ByVal avFilterList As Entities.AvList = Nothing)
        Util.writeToLog(Util.logMessageAction.ENTER, "[hst]=" & "[" & hersteller & "]")
        Dim sqlReadHaupttyp As String
        If haupttyp = sbaCleanAndLock Then
            cbHaupttyp.Enabled = False
            cbHaupttyp.Items.Clear()
        ElseIf haupttyp = sbaIncludeAll Then
            sqlReadHaupttyp = ""
            cbHaupttyp.Enabled = True
            cbHaupttyp.Items.Clear()
            ' Each result row holds htCode, the name text in the language with the lowest
            ' langOrder (one text through LIMIT 1), and fzaCode. DISTINCT collapses the repeated
            ' rows that the join with benennung b produces for each main type.
            sqlReadHaupttyp = "select distinct z.htCode , " & _
                "(select b1.text from benennung b1, language l where(b1.benennungsKlasse = " & Database.ClientDatabase.benennungsklasseHt & ")" & _
                " and b1.CodeWert = h.id  and b1.langIsoCodeID=l.ID order by l.langOrder asc limit 1) as textRes , z.fzaCode from zuordnung z, benennung b, haupttyp h"
            ' Reads the item at cbHersteller.SelectedIndex and concatenates its hstCode straight
            ' into the SQL text.
            sqlReadHaupttyp += " where z.hstCode = " & CType(cbHersteller.Items(cbHersteller.SelectedIndex), Entities.Hersteller).getHstCode
            ' The AV restriction applies only while mHsnTsn is set. The filter list is built the
            ' first time it is needed, by fillAvFilter.
            If Not mHsnTsn Is Nothing Then
                Util.writeToLog(Util.logMessageAction.LOG, "AV filter set")
                If mAvFilterList Is Nothing Then
                    fillAvFilter()
                End If
                ' Without an active engine filter row, a main type qualifies only through
                ' assignments with engine code 0. With the filter row active, its engine code must
                ' be in the list text from filter row 0.
                If Not filterRow(0) Then
                    sqlReadHaupttyp += " and z.motorAvCode = 0"
                Else
                    sqlReadHaupttyp += " and z.motorAvCode in (" & mAvFilterList.AvRowFilterList(0).GetAsString & ")"
                End If
                sqlReadHaupttyp += getHtFilter("and", "z.")
                sqlReadHaupttyp += getUtFilter("and", "z.")
            Else
                Util.writeToLog(Util.logMessageAction.LOG, "AV not filter set")
            End If
            ' Ties each assignment to its haupttyp row through fzaCode, hstCode and htCode, and
            ' ties the outer benennung to that row's id.
            sqlReadHaupttyp += " and z.fzaCode=h.fzaCode and z.hstCode=h.hstCode and z.htCode=h.htCode and b.codewert=h.id"
            ' Sorts on the alias textRes in lower case, so the order ignores case.
            sqlReadHaupttyp += " order by lower(textRes) asc"
            Dim dataTableHaupttyp As DataTable = mClientDatabase.dbReadDataTable(sqlReadHaupttyp)
            For Each row In dataTableHaupttyp.Rows
                ' The Haupttyp constructor receives fzaCode, htCode and text in that order, which
                ' are result columns 2, 0 and 1.
                cbHaupttyp.Items.Add(New Entities.Haupttyp(row(2), row(0), row(1)))
            Next
            Me.setDropDownWidth(cbHaupttyp, 0)
            ' With several rows, a pending gFormFocusLost is reset and the list is not opened. One
            ' focus loss therefore suppresses exactly one auto-open.
            If dataTableHaupttyp.Rows.Count > 1 Then
                If gFormFocusLost Then
                    gFormFocusLost = False
                Else
                    If Not supressAutoOpen And gAutoOpenListbox = True And Not GetVehicleDataSemaphor And Not cbNavigationByKey Then
                        cbHaupttyp.DroppedDown = True
                        cbHaupttyp.Focus()
                    End If
                End If
            ElseIf dataTableHaupttyp.Rows.Count = 1 Then
                ' A single main type is selected at once and the box stays enabled. The engine and
                ' body boxes, by contrast, lock themselves after a single-row selection.
                cbHaupttyp.SelectedIndex = 0
            Else
                cbHaupttyp.Enabled = False
            End If
        End If
        Util.writeToLog(Util.logMessageAction.LEAVE, "[hst]=" & "[" & hersteller & "]")
    End Sub

    ''' <summary>
    ''' Rebuilds the engine-equipment box for the selected manufacturer and main type. Only the
    ''' motor argument picks the mode.
    ''' </summary>
    Private Sub SuchbaumAuswahlMotor(ByVal hersteller As Object, ByVal haupttyp As Object, ByVal motor As Object, Optional ByVal supressAutoOpen As Boolean = False)
        Util.writeToLog(Util.logMessageAction.ENTER, "")
        Dim sqlReadMotor As String
        Dim avText As String
        Dim avCode As Integer
        If motor = sbaCleanAndLock Then
            cbMotorAv.Items.Clear()
            cbMotorAv.Enabled = False
        ElseIf motor = sbaIncludeAll Then
            sqlReadMotor = ""
            avText = ""
            cbMotorAv.Enabled = True
            cbMotorAv.Items.Clear()
            ' First query part: the code-0 row. It is included when filterRowIncludeAll(0) is
            ' true, and its text is looked up with codewert equal to the code itself.
            If filterRowIncludeAll(0) Then
                sqlReadMotor = "select distinct z.motorAvCode, " & _
                    "(" & _
                    "select b1.text " & _
                    "from benennung b1, language l " & _
                    "where b1.benennungsklasse=" & Database.ClientDatabase.benennungsklasseAv & " " & _
                    "And b1.codewert=z.motorAvCode " & _
                    "And b1.langIsoCodeID=l.ID " & _
                    "order by l.langOrder asc " & _
                    "LIMIT 1 " & _
                    ") " & _
                    "from zuordnung z " & _
                    "where z.hstCode=" & CType(cbHersteller.Items(cbHersteller.SelectedIndex), Entities.Hersteller).getHstCode & " " & _
                    "and z.fzaCode=" & CType(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Entities.Haupttyp).getFzaCode & " " & _
                    "and z.htCode=" & CType(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Entities.Haupttyp).getHtCode & " " & _
                    "and z.motorAvCode=0"
                sqlReadMotor += getUtFilter("and", "z.")
            End If
            ' Second query part: specific engine codes. Their text is found through the av row
            ' whose fzaCode, hstCode and avCode match the assignment. Without an active filter row
            ' 0, every non-zero code qualifies; with it, only the listed codes do.
            If mAvFilterList Is Nothing Or filterRow(0) Then
                ' Joins the two parts with UNION, which also drops rows that both parts return.
                If sqlReadMotor <> "" Then
                    sqlReadMotor &= " union "
                End If
                sqlReadMotor &= " select distinct z.motorAvCode, " & _
                    "(select b1.text " & _
                    "from benennung b1, language l " & _
                    "where b1.benennungsklasse=" & Database.ClientDatabase.benennungsklasseAv & " " & _
                    "and b1.codewert in ( select av.id from av where av.fzaCode=z.fzaCode and av.hstCode=z.hstCode and av.avCode=z.motorAvCode ) " & _
                    "and b1.langIsoCodeID=l.ID " & _
                    "order by l.langOrder asc " & _
                    "LIMIT(1) " & _
                    ") " & _
                    "from zuordnung z " & _
                    "where z.hstCode=" & CType(cbHersteller.Items(cbHersteller.SelectedIndex), Entities.Hersteller).getHstCode & " " & _
                    "and z.fzaCode=" & CType(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Entities.Haupttyp).getFzaCode & " " & _
                    "and z.htCode=" & CType(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Entities.Haupttyp).getHtCode
                If Not filterRow(0) Then
                    sqlReadMotor &= " and z.motorAvCode <> 0"
                Else
                    sqlReadMotor &= " and z.motorAvCode in (" & mAvFilterList.AvRowFilterList(0).GetAsString & ")"
                End If
                sqlReadMotor &= getUtFilter("and", "z.")
            End If
            Dim dataTableMotor As DataTable = mClientDatabase.dbReadDataTable(sqlReadMotor)
            Dim itemList As New ArrayList
            Dim avTextSet As Boolean = False
            For Each row In dataTableMotor.Rows
                ' The code-0 row takes the text from getAllOthersAvText only when other rows exist. A lone
                ' code-0 row keeps its database text, and an empty getAllOthersAvText leaves the row
                ' unchanged.
                If dataTableMotor.Rows.Count > 1 And row(0) = 0 Then
                    If String.IsNullOrEmpty(mClientDatabase.getAllOthersAvText()) Then
                        itemList.Add((New Entities.Ausstattung(row(0), row(1))))
                    Else
                        avTextSet = True
                        row(1) = mClientDatabase.getAllOthersAvText()
                        avText = mClientDatabase.getAllOthersAvText()
                        avCode = row(0)
                        itemList.Add((New Entities.Ausstattung(row(0), row(1))))
                    End If
                Else
                    itemList.Add((New Entities.Ausstattung(row(0), row(1))))
                End If
            Next
            'trick to display av text in dropdown 
            If avTextSet = True Then
                itemList.RemoveAt(0)
                itemList.Insert(itemList.Count, (New Entities.Ausstattung(avCode, avText)))
            End If
            For counter As Integer = 0 To itemList.Count - 1
                cbMotorAv.Items.Add(itemList.Item(counter))
            Next
            Me.setDropDownWidth(cbMotorAv, 0)
            ' Same auto-open rule as the main-type box, including resetting a pending
            ' gFormFocusLost.
            If dataTableMotor.Rows.Count > 1 Then
                If gFormFocusLost Then
                    gFormFocusLost = False
                Else
                    If Not supressAutoOpen And gAutoOpenListbox = True And Not GetVehicleDataSemaphor And Not cbNavigationByKey Then
                        cbMotorAv.DroppedDown = True
                        cbMotorAv.Focus()
                    End If
                End If
            ElseIf dataTableMotor.Rows.Count = 1 Then
                ' A single engine entry is selected and the box is locked. An empty result only
                ' disables the box.
                cbMotorAv.SelectedIndex = 0
                cbMotorAv.Enabled = False
            Else
                cbMotorAv.Enabled = False
            End If
        End If
        Util.writeToLog(Util.logMessageAction.LEAVE, "")
    End Sub

    ''' <summary>
    ''' Rebuilds the body-equipment box the same way as the engine box. It also filters by the
    ''' selected engine code and uses filter row 1 instead of 0. Only the karosserie argument picks
    ''' the mode.
    ''' </summary>
    Private Sub SuchbaumAuswahlKarosserie(ByVal hersteller As Object, ByVal haupttyp As Object, ByVal motor As Object, ByVal karosserie As Object, Optional ByVal supressAutoOpen As Boolean = False)
        Util.writeToLog(Util.logMessageAction.ENTER, "")
        Dim sqlReadKarosserie As String
        Dim avText As String
        Dim avCode As Integer
        If karosserie = sbaCleanAndLock Then
            cbKarosserieAv.Enabled = False
            cbKarosserieAv.Items.Clear()
        ElseIf karosserie = sbaIncludeAll Then
            sqlReadKarosserie = ""
            cbKarosserieAv.Enabled = True
            cbKarosserieAv.Items.Clear()
            If filterRowIncludeAll(1) Then
                ' Code-0 body rows for the chosen manufacturer, main type and engine code. The
                ' code-0 text comes from benennung with codewert equal to the code itself.
                sqlReadKarosserie = "select distinct z.karosserieAvCode, (select b1.text from benennung b1, language l where b1.benennungsklasse=" & Database.ClientDatabase.benennungsklasseAv & " and b1.langIsoCodeID=l.ID and b1.codewert = z.karosserieAvCode order by l.langOrder asc LIMIT 1 ) from zuordnung z where z.hstCode=" & CType(cbHersteller.Items(cbHersteller.SelectedIndex), Entities.Hersteller).getHstCode & " and z.fzaCode=" & CType(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Entities.Haupttyp).getFzaCode & " and z.htCode=" & CType(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Entities.Haupttyp).getHtCode & " and z.motorAvCode=" & CType(cbMotorAv.Items(cbMotorAv.SelectedIndex), Entities.Ausstattung).getAvCode & " and z.karosserieAvCode=0"
                sqlReadKarosserie += getUtFilter("and", "z.")
            End If
            ' Specific body codes: every non-zero code while filter row 1 is inactive, otherwise
            ' only the codes listed in filter row 1.
            If mAvFilterList Is Nothing Or filterRow(1) Then
                If sqlReadKarosserie <> "" Then
                    sqlReadKarosserie &= " union "
                End If
                sqlReadKarosserie &= " select distinct z.karosserieAvCode, (select b1.text from benennung b1, language l where b1.benennungsklasse=" & Database.ClientDatabase.benennungsklasseAv & " and b1.codewert in ( select av.id from av where av.fzaCode=z.fzaCode and av.hstCode=z.hstCode and av.avCode=z.karosserieAvCode ) and b1.langIsoCodeID=l.ID order by l.langOrder asc LIMIT 1 ) from zuordnung z where z.hstCode=" & CType(cbHersteller.Items(cbHersteller.SelectedIndex), Entities.Hersteller).getHstCode & " and z.fzaCode=" & CType(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Entities.Haupttyp).getFzaCode & " and z.htCode=" & CType(cbHaupttyp.Items(cbHaupttyp.SelectedIndex), Entities.Haupttyp).getHtCode & " and z.motorAvCode=" & CType(cbMotorAv.Items(cbMotorAv.SelectedIndex), Entities.Ausstattung).getAvCode
                If Not filterRow(1) Then
                    sqlReadKarosserie &= " and z.karosserieAvCode <> 0"
                Else
                    sqlReadKarosserie &= " and z.karosserieAvCode in (" & mAvFilterList.AvRowFilterList(1).GetAsString & ")"
                End If
                sqlReadKarosserie &= getUtFilter("and", "z.")
            End If
            Dim dataTableKarosserie As DataTable = mClientDatabase.dbReadDataTable(sqlReadKarosserie)
            Dim itemList As New ArrayList
            avText = ""
            Dim avTextSet As Boolean = False
            ' The all-others text is also written back into the DataTable row. The table row and
            ' the list entry then carry the same text.
            For Each row In dataTableKarosserie.Rows
                If dataTableKarosserie.Rows.Count > 1 And row(0) = 0 Then
                    If String.IsNullOrEmpty(mClientDatabase.getAllOthersAvText()) Then
                        itemList.Add((New Entities.Ausstattung(row(0), row(1))))
                    Else
                        avTextSet = True
                        row(1) = mClientDatabase.getAllOthersAvText()
                        avText = mClientDatabase.getAllOthersAvText()
                        avCode = row(0)
                        itemList.Add((New Entities.Ausstattung(row(0), row(1))))
                    End If
                Else
                    itemList.Add((New Entities.Ausstattung(row(0), row(1))))
                End If
            Next
            'trick to display av text in dropdown 
            If avTextSet = True Then
                itemList.RemoveAt(0)
                itemList.Insert(itemList.Count, (New Entities.Ausstattung(avCode, avText)))
            End If
            For counter As Integer = 0 To itemList.Count - 1
                cbKarosserieAv.Items.Add(itemList.Item(counter))
            Next
            Me.setDropDownWidth(cbKarosserieAv, 0)
            ' Opens the list only when the caller did not suppress it, auto-open is enabled, no
            ' vehicle-data fetch is running and the user is not navigating by keyboard.
            If dataTableKarosserie.Rows.Count > 1 Then
                If gFormFocusLost Then
                    gFormFocusLost = False
                Else
                    If Not supressAutoOpen And gAutoOpenListbox = True And Not GetVehicleDataSemaphor And Not cbNavigationByKey Then
                        cbKarosserieAv.DroppedDown = True
                        cbKarosserieAv.Focus()
                    End If
                End If
            ElseIf dataTableKarosserie.Rows.Count = 1 Then
                ' One body entry is chosen and locked. With none, the box is only disabled.
                cbKarosserieAv.SelectedIndex = 0
                cbKarosserieAv.Enabled = False
            Else
                cbKarosserieAv.Enabled = False
            End If
        End If
        Util.writeToLog(Util.logMessageAction.LEAVE, "")
    End Sub

End Class
