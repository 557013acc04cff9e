' String table that the code reads and that no file holds: each member returns its own name (placeholder).
Namespace App.Dialogs
    Friend NotInheritable Class StringTable
        Public Shared Function DescriptionSeparator() As String
            Return NameOf(DescriptionSeparator)
        End Function
        Public Shared Function EvaluationLicenseType() As String
            Return NameOf(EvaluationLicenseType)
        End Function
        Public Shared Function TASK_METADATA_AMBIGUOUS_BATCH() As String
            Return NameOf(TASK_METADATA_AMBIGUOUS_BATCH)
        End Function
        Public Shared Function TASK_METADATA_APPLY() As String
            Return NameOf(TASK_METADATA_APPLY)
        End Function
        Public Shared Function TASK_METADATA_BATCH_IMPORT() As String
            Return NameOf(TASK_METADATA_BATCH_IMPORT)
        End Function
        Public Shared Function TASK_METADATA_EXCEPTION_BATCH() As String
            Return NameOf(TASK_METADATA_EXCEPTION_BATCH)
        End Function
        Public Shared Function TASK_METADATA_LIBRARY() As String
            Return NameOf(TASK_METADATA_LIBRARY)
        End Function
        Public Shared Function Text10184L22() As String
            Return NameOf(Text10184L22)
        End Function
        Public Shared Function Text10512L134() As String
            Return NameOf(Text10512L134)
        End Function
        Public Shared Function Text10678L8() As String
            Return NameOf(Text10678L8)
        End Function
        Public Shared Function Text10686L258() As String
            Return NameOf(Text10686L258)
        End Function
        Public Shared Function Text11048L148() As String
            Return NameOf(Text11048L148)
        End Function
        Public Shared Function Text11204L100() As String
            Return NameOf(Text11204L100)
        End Function
        Public Shared Function Text11368L22() As String
            Return NameOf(Text11368L22)
        End Function
        Public Shared Function Text11568L12() As String
            Return NameOf(Text11568L12)
        End Function
        Public Shared Function Text11580L76() As String
            Return NameOf(Text11580L76)
        End Function
        Public Shared Function Text11692L46() As String
            Return NameOf(Text11692L46)
        End Function
        Public Shared Function Text11784L16() As String
            Return NameOf(Text11784L16)
        End Function
        Public Shared Function Text11800L30() As String
            Return NameOf(Text11800L30)
        End Function
        Public Shared Function Text12276L24() As String
            Return NameOf(Text12276L24)
        End Function
        Public Shared Function Text12362L28() As String
            Return NameOf(Text12362L28)
        End Function
        Public Shared Function Text13014L2() As String
            Return NameOf(Text13014L2)
        End Function
        Public Shared Function Text13016L42() As String
            Return NameOf(Text13016L42)
        End Function
        Public Shared Function Text13374L24() As String
            Return NameOf(Text13374L24)
        End Function
        Public Shared Function Text13476L22() As String
            Return NameOf(Text13476L22)
        End Function
        Public Shared Function Text13498L114() As String
            Return NameOf(Text13498L114)
        End Function
        Public Shared Function Text1364L306() As String
            Return NameOf(Text1364L306)
        End Function
        Public Shared Function Text13682L112() As String
            Return NameOf(Text13682L112)
        End Function
        Public Shared Function Text14112L32() As String
            Return NameOf(Text14112L32)
        End Function
        Public Shared Function Text14374L12() As String
            Return NameOf(Text14374L12)
        End Function
        Public Shared Function Text14490L18() As String
            Return NameOf(Text14490L18)
        End Function
        Public Shared Function Text14630L52() As String
            Return NameOf(Text14630L52)
        End Function
        Public Shared Function Text14760L24() As String
            Return NameOf(Text14760L24)
        End Function
        Public Shared Function Text14816L42() As String
            Return NameOf(Text14816L42)
        End Function
        Public Shared Function Text15158L42() As String
            Return NameOf(Text15158L42)
        End Function
        Public Shared Function Text15772L156() As String
            Return NameOf(Text15772L156)
        End Function
        Public Shared Function Text16000L38() As String
            Return NameOf(Text16000L38)
        End Function
        Public Shared Function Text16144L54() As String
            Return NameOf(Text16144L54)
        End Function
        Public Shared Function Text16154L44() As String
            Return NameOf(Text16154L44)
        End Function
        Public Shared Function Text16342L30() As String
            Return NameOf(Text16342L30)
        End Function
        Public Shared Function Text16904L66() As String
            Return NameOf(Text16904L66)
        End Function
        Public Shared Function Text17184L310() As String
            Return NameOf(Text17184L310)
        End Function
        Public Shared Function Text17676L28() As String
            Return NameOf(Text17676L28)
        End Function
        Public Shared Function Text17936L22() As String
            Return NameOf(Text17936L22)
        End Function
        Public Shared Function Text18106L26() As String
            Return NameOf(Text18106L26)
        End Function
        Public Shared Function Text18286L56() As String
            Return NameOf(Text18286L56)
        End Function
        Public Shared Function Text18628L36() As String
            Return NameOf(Text18628L36)
        End Function
        Public Shared Function Text18874L18() As String
            Return NameOf(Text18874L18)
        End Function
        Public Shared Function Text18948L58() As String
            Return NameOf(Text18948L58)
        End Function
        Public Shared Function Text18958L48() As String
            Return NameOf(Text18958L48)
        End Function
        Public Shared Function Text19550L30() As String
            Return NameOf(Text19550L30)
        End Function
        Public Shared Function Text20258L22() As String
            Return NameOf(Text20258L22)
        End Function
        Public Shared Function Text20550L36() As String
            Return NameOf(Text20550L36)
        End Function
        Public Shared Function Text20648L28() As String
            Return NameOf(Text20648L28)
        End Function
        Public Shared Function Text20768L26() As String
            Return NameOf(Text20768L26)
        End Function
        Public Shared Function Text20L4() As String
            Return NameOf(Text20L4)
        End Function
        Public Shared Function Text21156L26() As String
            Return NameOf(Text21156L26)
        End Function
        Public Shared Function Text21242L156() As String
            Return NameOf(Text21242L156)
        End Function
        Public Shared Function Text2126L2() As String
            Return NameOf(Text2126L2)
        End Function
        Public Shared Function Text21780L34() As String
            Return NameOf(Text21780L34)
        End Function
        Public Shared Function Text21866L58() As String
            Return NameOf(Text21866L58)
        End Function
        Public Shared Function Text22542L40() As String
            Return NameOf(Text22542L40)
        End Function
        Public Shared Function Text22542L50() As String
            Return NameOf(Text22542L50)
        End Function
        Public Shared Function Text22906L52() As String
            Return NameOf(Text22906L52)
        End Function
        Public Shared Function Text23172L238() As String
            Return NameOf(Text23172L238)
        End Function
        Public Shared Function Text24836L22() As String
            Return NameOf(Text24836L22)
        End Function
        Public Shared Function Text24L4() As String
            Return NameOf(Text24L4)
        End Function
        Public Shared Function Text25096L376() As String
            Return NameOf(Text25096L376)
        End Function
        Public Shared Function Text25672L54() As String
            Return NameOf(Text25672L54)
        End Function
        Public Shared Function Text25890L10() As String
            Return NameOf(Text25890L10)
        End Function
        Public Shared Function Text26804L44() As String
            Return NameOf(Text26804L44)
        End Function
        Public Shared Function Text2692L62() As String
            Return NameOf(Text2692L62)
        End Function
        Public Shared Function Text27012L46() As String
            Return NameOf(Text27012L46)
        End Function
        Public Shared Function Text27148L202() As String
            Return NameOf(Text27148L202)
        End Function
        Public Shared Function Text27826L26() As String
            Return NameOf(Text27826L26)
        End Function
        Public Shared Function Text29450L132() As String
            Return NameOf(Text29450L132)
        End Function
        Public Shared Function Text3016L22() As String
            Return NameOf(Text3016L22)
        End Function
        Public Shared Function Text30448L66() As String
            Return NameOf(Text30448L66)
        End Function
        Public Shared Function Text3078L32() As String
            Return NameOf(Text3078L32)
        End Function
        Public Shared Function Text30906L14() As String
            Return NameOf(Text30906L14)
        End Function
        Public Shared Function Text31436L34() As String
            Return NameOf(Text31436L34)
        End Function
        Public Shared Function Text3230L62() As String
            Return NameOf(Text3230L62)
        End Function
        Public Shared Function Text3626L22() As String
            Return NameOf(Text3626L22)
        End Function
        Public Shared Function Text3648L34() As String
            Return NameOf(Text3648L34)
        End Function
        Public Shared Function Text3718L14() As String
            Return NameOf(Text3718L14)
        End Function
        Public Shared Function Text372L36() As String
            Return NameOf(Text372L36)
        End Function
        Public Shared Function Text3798L22() As String
            Return NameOf(Text3798L22)
        End Function
        Public Shared Function Text3866L22() As String
            Return NameOf(Text3866L22)
        End Function
        Public Shared Function Text3870L18() As String
            Return NameOf(Text3870L18)
        End Function
        Public Shared Function Text3894L36() As String
            Return NameOf(Text3894L36)
        End Function
        Public Shared Function Text408L6() As String
            Return NameOf(Text408L6)
        End Function
        Public Shared Function Text4116L18() As String
            Return NameOf(Text4116L18)
        End Function
        Public Shared Function Text4176L6() As String
            Return NameOf(Text4176L6)
        End Function
        Public Shared Function Text4182L32() As String
            Return NameOf(Text4182L32)
        End Function
        Public Shared Function Text4192L22() As String
            Return NameOf(Text4192L22)
        End Function
        Public Shared Function Text4358L12() As String
            Return NameOf(Text4358L12)
        End Function
        Public Shared Function Text448L10() As String
            Return NameOf(Text448L10)
        End Function
        Public Shared Function Text4636L38() As String
            Return NameOf(Text4636L38)
        End Function
        Public Shared Function Text4732L18() As String
            Return NameOf(Text4732L18)
        End Function
        Public Shared Function Text4956L62() As String
            Return NameOf(Text4956L62)
        End Function
        Public Shared Function Text5072L98() As String
            Return NameOf(Text5072L98)
        End Function
        Public Shared Function Text5170L44() As String
            Return NameOf(Text5170L44)
        End Function
        Public Shared Function Text5656L12() As String
            Return NameOf(Text5656L12)
        End Function
        Public Shared Function Text6060L46() As String
            Return NameOf(Text6060L46)
        End Function
        Public Shared Function Text6398L22() As String
            Return NameOf(Text6398L22)
        End Function
        Public Shared Function Text6568L34() As String
            Return NameOf(Text6568L34)
        End Function
        Public Shared Function Text6602L48() As String
            Return NameOf(Text6602L48)
        End Function
        Public Shared Function Text6624L16() As String
            Return NameOf(Text6624L16)
        End Function
        Public Shared Function Text6810L36() As String
            Return NameOf(Text6810L36)
        End Function
        Public Shared Function Text694L34() As String
            Return NameOf(Text694L34)
        End Function
        Public Shared Function Text7040L12() As String
            Return NameOf(Text7040L12)
        End Function
        Public Shared Function Text7186L44() As String
            Return NameOf(Text7186L44)
        End Function
        Public Shared Function Text7340L30() As String
            Return NameOf(Text7340L30)
        End Function
        Public Shared Function Text8166L34() As String
            Return NameOf(Text8166L34)
        End Function
        Public Shared Function Text8200L2() As String
            Return NameOf(Text8200L2)
        End Function
        Public Shared Function Text8204L46() As String
            Return NameOf(Text8204L46)
        End Function
        Public Shared Function Text8250L12() As String
            Return NameOf(Text8250L12)
        End Function
        Public Shared Function Text8308L152() As String
            Return NameOf(Text8308L152)
        End Function
        Public Shared Function Text8384L40() As String
            Return NameOf(Text8384L40)
        End Function
        Public Shared Function Text8770L6() As String
            Return NameOf(Text8770L6)
        End Function
        Public Shared Function Text8836L36() As String
            Return NameOf(Text8836L36)
        End Function
        Public Shared Function Text9086L30() As String
            Return NameOf(Text9086L30)
        End Function
        Public Shared Function Text9146L20() As String
            Return NameOf(Text9146L20)
        End Function
        Public Shared Function Text9396L34() As String
            Return NameOf(Text9396L34)
        End Function
        Public Shared Function Text9558L28() As String
            Return NameOf(Text9558L28)
        End Function
        Public Shared Function Text9976L106() As String
            Return NameOf(Text9976L106)
        End Function
        Public Shared Function Ф() As String
            Return NameOf(Ф)
        End Function
        Public Shared Function Ҝ() As String
            Return NameOf(Ҝ)
        End Function
        Public Shared Function AgreementFileName() As String
            Return NameOf(AgreementFileName)
        End Function
        Public Shared Function SettingsFileName() As String
            Return NameOf(SettingsFileName)
        End Function
        Public Shared Function DelimiterSettingName() As String
            Return NameOf(DelimiterSettingName)
        End Function
        Public Shared Function CharacterMappingFileName() As String
            Return NameOf(CharacterMappingFileName)
        End Function
    End Class
End Namespace
