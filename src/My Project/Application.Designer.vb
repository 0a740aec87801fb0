Namespace My

    ' Starts the program: the compiler's My template supplies Main, and this makes SnakeGame the
    ' main form.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ' Mono draws no text in a bordered label (PAUSED) when text rendering is left to GDI, so
        ' the program keeps GDI+ rendering.
        Protected Overrides Function OnInitialize(commandLineArgs As Global.System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            Global.System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(True)
            Return MyBase.OnInitialize(commandLineArgs)
        End Function

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SnakeGame.SnakeGame
        End Sub
    End Class
End Namespace
