''' <summary>
''' Provides ARI_CERT, a public routine whose empty body returns at once.
''' </summary>
Module PSEUDO_COILS

	Public Sub ARI_CERT()

	End Sub

End Module
