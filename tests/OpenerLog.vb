Imports System.IO

''' <summary>
''' What reached the desktop's opener: the stand-in stubs/Opener/xdg-open (on the PATH of tests/run.sh) appends each page
''' or address it is given, one line a page, to ~/xdg-open.log.
''' </summary>
Friend Module OpenerLog

    Private ReadOnly mstrLog As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "xdg-open.log")

    Friend Sub Clear()
        File.Delete(mstrLog)
    End Sub

    ''' <summary>The pages opened since Clear, once there are intCount of them (the opener runs apart: up to 10 s).</summary>
    Friend Function Opened(ByVal intCount As Integer) As String()
        Dim dteEnd As Date = Now.AddSeconds(10)
        Do Until (File.Exists(mstrLog) AndAlso File.ReadAllLines(mstrLog).Length >= intCount) OrElse Now > dteEnd
            Threading.Thread.Sleep(100)
        Loop
        Return File.ReadAllLines(mstrLog)
    End Function

End Module
