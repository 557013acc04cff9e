' Two choices: leave the job running, or kill it when its duration ends.
Namespace Pelvera.XPlica
    '*****************************************************************************
    <Serializable()> Public Enum ScheduleTaskStopType
        DontKillJobAtDurationEnd
        KillJobAtDurationEnd
    End Enum
End Namespace
