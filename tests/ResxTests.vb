Imports System.Reflection

''' <summary>
''' The forms whose designers read their .resx through ComponentResourceManager: each designer's
''' InitializeComponent must find every string, icon and image it asks for.
''' </summary>
Public Class ResxTests

    ''' <summary>
    ''' Runs each designer's InitializeComponent on a bare form (the base Form constructor only, so
    ''' that no form constructor shows the MDI window or asks about a project). A missing .resx, key,
    ''' or resource reader fails with MissingManifestResourceException or a type load error. The
    ''' forms are not disposed: mdiMain's Dispose ends the program.
    ''' </summary>
    <Fact>
    Public Sub EachFormReadsItsResources()
        Dim sForms() As String = {"frmWizard", "WaitSplashScreen", "mdiMain", "frmSearch", "frmDataCollection",
                                  "frmDataImportWizard", "frmMozdehConversionOptions", "frmLanguageClassification",
                                  "frmTimeSeriesScanning", "Network"}
        Dim asm As Assembly = GetType(frmWizard).Assembly
        TestDialogs.Reset()
        TestDialogs.Ui(Sub()
                           For Each sForm As String In sForms
                               Dim t As Type = asm.GetType("MozdehTwitterTimeSeriesAnalysis." & sForm, True)
                               Dim f As Form = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(t), Form)
                               GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(f, Nothing)
                               Try
                                   t.GetMethod("InitializeComponent", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Nothing)
                               Catch ex As TargetInvocationException
                                   Throw New Exception(sForm & ": " & ex.InnerException.Message, ex.InnerException)
                               End Try
                           Next
                       End Sub)
        ' Spot checks that the values are the resources' own: an icon, an image and the first-start text.
        Dim rm As New System.ComponentModel.ComponentResourceManager(GetType(frmWizard))
        Assert.Equal(16, CType(rm.GetObject("$this.Icon"), Drawing.Icon).Width)
        Assert.IsAssignableFrom(Of Drawing.Image)(rm.GetObject("PictureBox1.Image"))
        Assert.Contains("Cancel", rm.GetString("txtAbout.Text"))
    End Sub

End Class
