Imports System.Globalization
Imports System.IO.Compression
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' Test plumbing, not under test. The program's default form instances (My.Forms) belong to the
''' thread that first uses them, so every test body runs on one UI thread with a message loop. A
''' timer there closes any other window (MsgBox, file dialogs) a path opens, and notes its title and message.
''' </summary>
Module Ui
    Private host As Form
    Private ReadOnly started As New ManualResetEventSlim()
    Public ReadOnly Dismissed As New List(Of String)
    ''' <summary>True: answer a message box with its OK button instead of closing it.</summary>
    Public Accept As Boolean
    Private made As Boolean

    Private Sub Start()
        Dim t As New Thread(Sub()
                                host = New Form With {.ShowInTaskbar = False}
                                Dim h = host.Handle
                                Dim closer As New System.Windows.Forms.Timer With {.Interval = 150}
                                AddHandler closer.Tick, AddressOf CloseStrays
                                closer.Start()
                                started.Set()
                                Application.Run()
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        started.Wait()
    End Sub

    Private Sub CloseStrays(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f IsNot host AndAlso Not (TypeOf f Is MainForm Or TypeOf f Is BMSCoach Or TypeOf f Is GraphActions Or TypeOf f Is BrakeControl) AndAlso f.Visible Then
                Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Dismissed.Add(f.Text & ": " & If(message Is Nothing, "", CStr(message.GetValue(f))))
                Dim ok = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK OrElse b.Text = "OK")
                If Accept AndAlso ok IsNot Nothing Then ok.PerformClick() Else f.Close()
            End If
        Next
    End Sub

    ''' <summary>Runs body on the UI thread after giving the program a fresh temp AppDataFolder.</summary>
    Public Sub Run(body As Action)
        SyncLock started
            If host Is Nothing Then Start()
        End SyncLock
        Dim failure As ExceptionDispatchInfo = Nothing
        host.Invoke(Sub()
                        Try
                            If Not made Then made = True : loading = True : App.Forms.MainForm.Tag = "made while loading, as at start"
                            Fresh()
                            body()
                        Catch ex As Exception
                            failure = ExceptionDispatchInfo.Capture(ex)
                        End Try
                    End Sub)
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    Public Property Temp As String

    Private Sub Fresh()
        If Temp IsNot Nothing Then Directory.Delete(Temp, True)
        Temp = Path.Combine(Path.GetTempPath(), "bmstest-" & Guid.NewGuid().ToString("N").Substring(0, 8)) & "/"
        Directory.CreateDirectory(Temp)
        AppDataFolder = Temp : datafolder = Temp : SquadFolder = Temp : MediaFolder = Temp : configfile = Temp & "BMS.ini"
        loading = False : BMSclosing = False : calmode = datacollect : demo = False
        Comparison = False : showfeedback = False : selecttrial = False
        SampleRate = 1000 : SampleCount = 0 : compsamplecount = 0 : forcethreshold = 50
        forcefiltercutoff = 50 : dispfiltercutoff = 15 : velocityfiltercutoff = 15 : accelfiltercutoff = 15
        Dismissed.Clear() : Accept = False
    End Sub

    Public Function StatusLog() As String
        Dim f = AppDataFolder & "BMSSystemStatus.txt"
        Return If(File.Exists(f), File.ReadAllText(f), "")
    End Function
End Module

''' <summary>Writes a one-sheet .xlsx (numbers as numbers, anything else as inline text).</summary>
Module Xlsx
    Public Sub Write(path As String, rows As IEnumerable(Of Object()))
        Const main = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Const rel = "http://schemas.openxmlformats.org/package/2006/relationships"
        Const odr = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        Dim sheet As New Text.StringBuilder("<worksheet xmlns=""" & main & """><sheetData>")
        Dim r = 0
        For Each row In rows
            r += 1
            sheet.Append("<row r=""" & r & """>")
            For c = 0 To row.Length - 1
                If row(c) Is Nothing Then Continue For
                Dim ref = ChrW(AscW("A"c) + c) & r
                If TypeOf row(c) Is String Then
                    sheet.Append("<c r=""" & ref & """ t=""inlineStr""><is><t>" & Security.SecurityElement.Escape(CStr(row(c))) & "</t></is></c>")
                Else
                    sheet.Append("<c r=""" & ref & """><v>" & Convert.ToDouble(row(c)).ToString("R", CultureInfo.InvariantCulture) & "</v></c>")
                End If
            Next
            sheet.Append("</row>")
        Next
        sheet.Append("</sheetData></worksheet>")
        Dim parts As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
            {"_rels/.rels", "<Relationships xmlns=""" & rel & """><Relationship Id=""rId1"" Type=""" & odr & "/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"},
            {"xl/workbook.xml", "<workbook xmlns=""" & main & """ xmlns:r=""" & odr & """><sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", "<Relationships xmlns=""" & rel & """><Relationship Id=""rId1"" Type=""" & odr & "/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"},
            {"xl/worksheets/sheet1.xml", sheet.ToString()}}
        Using zip As New ZipArchive(File.Create(path), ZipArchiveMode.Create)
            For Each p In parts
                Using w As New StreamWriter(zip.CreateEntry(p.Key).Open())
                    w.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & p.Value)
                End Using
            Next
        End Using
    End Sub
End Module

''' <summary>
''' A made-up countermovement jump: 1 s standing at body weight W, a 0.4 s dip 300 N below W, a
''' 0.3 s push-off to Peak, a 30 ms fall to 0 N, 0.4 s flight at 0 N, a 30 ms rise to W, a 0.3 s
''' landing that stops the body, 0.5 s standing. The push-off is sized so the take-off speed fits
''' the flight (g * 0.2 s). Times are where the force crosses the 50 N thresholds the analysis uses.
''' </summary>
Class Cmj
    Public Const Flight = 0.4, Thr = 50.0, G = 9.807
    Public ReadOnly Force As New List(Of Double)
    Public Peak, MoveStart, Takeoff, Landing As Double

    Public Sub New(mass As Double, rate As Integer)
        Dim W = mass * G, v = G * Flight / 2
        Dim dip = 300.0, push = (mass * v + dip * 0.4 * 2 / Math.PI + W * 0.03 / 2) / (0.3 * 2 / Math.PI)
        Dim land = (mass * v + W * 0.03 / 2) / (0.3 * 2 / Math.PI)
        Peak = W + push
        MoveStart = 1.0 + 0.4 * Math.Asin(Thr / dip) / Math.PI
        Takeoff = 1.7 + 0.03 * (1 - Thr / W)
        Landing = 1.73 + Flight + 0.03 * Thr / W
        Dim seg = Sub(T As Double, f As Func(Of Double, Double))
                      Dim n = CInt(T * rate)
                      For i = 0 To n - 1
                          Force.Add(f(i / n))
                      Next
                  End Sub
        seg(1.0, Function(u) W)
        seg(0.4, Function(u) W - dip * Math.Sin(Math.PI * u))
        seg(0.3, Function(u) W + push * Math.Sin(Math.PI * u))
        seg(0.03, Function(u) W * (1 - u))
        seg(Flight, Function(u) 0.0)
        seg(0.03, Function(u) W * u)
        seg(0.3, Function(u) W + land * Math.Sin(Math.PI * u))
        seg(0.5, Function(u) W)
    End Sub

    ''' <summary>As a force-plate export: A1 marker, B2 body mass, B3 rate, from row 9 left and right force.</summary>
    Public Shared Function Export(path As String, mass As Double, rate As Integer) As Cmj
        Dim jump As New Cmj(mass, rate)
        Dim rows As New List(Of Object()) From {New Object() {"ForceDecks raw data export"}, New Object() {"Body mass (kg)", mass},
            New Object() {"Sample rate (Hz)", rate}, New Object() {"-"}, New Object() {"-"}, New Object() {"-"}, New Object() {"-"},
            New Object() {"Time (s)", "Left (N)", "Right (N)"}}
        For i = 0 To jump.Force.Count - 1
            rows.Add(New Object() {i / rate, jump.Force(i) / 2, jump.Force(i) / 2})
        Next
        Xlsx.Write(path, rows)
        Return jump
    End Function
End Class
