''' <summary>
''' The start of this part: runs the form that args(0) names, for example "TrayFolder.exe Login".
''' </summary>
Module Start

    <STAThread()> Sub Main(ByVal args() As String)
        Application.Run(CType(Activator.CreateInstance(Type.GetType("TrayFolder." & args(0), True, True)), Form))
    End Sub

End Module
