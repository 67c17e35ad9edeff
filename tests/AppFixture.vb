Imports System.Runtime.CompilerServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once for all tests as its own start-up does: the main form is shown, which
''' runs FrmMain_Load (modMain.Main, settings, fonts) and FrmMain_Shown.
''' </summary>
Public Module App

    Private started As Boolean

    Public ReadOnly Property Main As SketchNC.frmMain
        Get
            If Not started Then
                started = True
                ' The test host's own arguments are no drawing files: start as a user does, with none.
                GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                    SetValue(SketchNC.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
                SketchNC.My.MyProject.Forms.frmMain.Show()
                Application.DoEvents()
                ' Under the test host, Application.ExecutablePath is the host's: point AppPath at the
                ' program's own folder, as it is when SketchNC.exe runs, and read its font from there.
                AppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
                LoadCharacters(AppPath & "\Fonts\default.chr")
            End If
            Return SketchNC.My.MyProject.Forms.frmMain
        End Get
    End Property

    ''' <summary>Starts the program if needed and leaves an empty drawing on one layer with no command active.</summary>
    Public Sub NewDrawing()
        Dim f = Main
        If CMDActive Then TerminateCommand(True)
        ReDim gFile(0)
        ' one Default layer, as opening a drawing makes it
        ReDim DXFLayers(0)
        DXFLayers(0).Enable = True
        DXFLayers(0).Name = "Default"
        DXFLayers(0).GSettings = defLayer
        DXFLayers(0).Color = ColorToLong(Color.Black)
        ActiveLayer = 0
    End Sub

    ''' <summary>Runs job while a timer closes each modal box it shows; returns their titles.</summary>
    Public Function Boxes(job As Action) As List(Of String)
        Dim shown As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If frm.Modal Then shown.Add(frm.Text) : frm.Close()
                               Next
                           End Sub
        t.Start()
        Try
            job()
        Finally
            t.Dispose()
        End Try
        Return shown
    End Function

    ''' <summary>A file in a fresh temporary folder.</summary>
    Public Function TempFile(name As String) As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "snc-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return Path.Combine(d, name)
    End Function

End Module
