Module General
    ''' <summary>
    ''' Stores a setting of the program under the given section and key.
    ''' </summary>
    Friend Sub WckUZ8LqPt(ByVal section As String, ByVal key As String, ByVal value As String)
        Interaction.SaveSetting("Migrator4Act", section, key, value)
    End Sub
End Module
