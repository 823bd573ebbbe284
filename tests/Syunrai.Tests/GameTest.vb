<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts every test as Main starts the program (Init, ReadHandle, StandBy) from the build
''' output, then closes the game window, so that Title and GameMain run one frame and return
''' unless a test opens the window again.
''' </summary>
Public MustInherit Class GameTest
    Protected ReadOnly fOut As New StringWriter()

    Protected Sub New()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Console.SetOut(fOut)
        vScreenMode = 1
        Open()
        ReadHandle()
        StandBy()
        ClearObject()
        GameEnd()
    End Sub

    ''' <summary>
    ''' Init, which opens the game window; GameMain then runs until a life or a stage ends.
    ''' </summary>
    Protected Sub Open()
        Init()
        ' LoadStage opens the stage files in Application.StartupPath, which is the test host's
        ' folder here, so they are named by the way from there to the build output.
        Dim vWay As String = New Uri(Application.StartupPath & "/").MakeRelativeUri(New Uri(Environment.CurrentDirectory & "/")).ToString()
        For vCnt As Integer = 1 To 4
            aStageData(vCnt) = vWay & aStageData(vCnt)
        Next
    End Sub

    ''' <summary>
    ''' Counts the shots, bullets or other slots in use.
    ''' </summary>
    Protected Shared Function Used(Of T)(pSlots() As T) As Integer
        Return pSlots.Count(Function(s) s IsNot Nothing)
    End Function

End Class
