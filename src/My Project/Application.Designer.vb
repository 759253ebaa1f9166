Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BVE5_Route_Builder_for_GB_Maps.Main
        End Sub

    End Class

End Namespace
