' TaskProgressForm's task and runner fields, which no file of the first commit declares (its constructor sets
' objTaskData; StartTask creates taskRunner).
Namespace SharePointConnection

    Partial Public Class TaskProgressForm
        Private objTaskData As ImportModel.ContentSource
        Private taskRunner As ValidationResultStore
    End Class

End Namespace
