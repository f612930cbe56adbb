' Message boxes wait for a click; tests run on one thread at a time so that a timer can close them.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Boxes
    ''' <summary>
    ''' Runs action while a timer on this thread closes every open form; returns how many it closed.
    ''' </summary>
    Function CloseBoxes(action As Action) As Integer
        Dim closed As Integer = 0
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       f.Close()
                                       closed += 1
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return closed
    End Function
End Module
