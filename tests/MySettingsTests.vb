' MySettings.Value makes the settings once under a lock; a caller that finds them already made
' once it holds the lock must still let the lock go.
Public Class MySettingsTests
    <Fact>
    Public Sub ValueReleasesTheLockWhenAnotherThreadMadeTheSettingsFirst()
        ' MySettings and its fields are not public, so they are reached by reflection.
        Dim settingsType As Type = GetType(RCAddInRocketAnimationVB.Form1).Assembly.GetType("RCAddInRocketAnimationVB.MySettings")
        Dim valueField As FieldInfo = settingsType.GetField("m_Value", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim syncObject As Object = settingsType.GetField("m_SyncObject", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim read As New Threading.ManualResetEvent(False)
        Dim done As New Threading.ManualResetEvent(False)
        Dim reader As New Threading.Thread(Sub()
                                               settingsType.GetProperty("Value").GetValue(Nothing)
                                               read.Set()
                                               done.WaitOne()
                                           End Sub)
        ' m_Value is cleared so that Value has to make the settings, and the lock is held so the
        ' reader blocks inside it.
        valueField.SetValue(Nothing, Nothing)
        Threading.Monitor.Enter(syncObject)
        reader.Start()
        Threading.SpinWait.SpinUntil(Function() reader.ThreadState = Threading.ThreadState.WaitSleepJoin, 5000)
        ' Once the reader is blocked, the settings are filled in as if another thread made them
        ' first, and then the lock is released.
        valueField.SetValue(Nothing, Activator.CreateInstance(settingsType))
        Threading.Monitor.Exit(syncObject)
        Assert.True(read.WaitOne(5000))
        ' TryEnter from this thread succeeds only if the reader let the lock go; done keeps the
        ' reader waiting until this check is made.
        Dim released As Boolean = Threading.Monitor.TryEnter(syncObject, 1000)
        If released Then Threading.Monitor.Exit(syncObject)
        done.Set()
        reader.Join()
        Assert.True(released)
    End Sub
End Class
