' Evaluation type values, numbered implicitly zero to four, Expired through MultiServer.
Namespace Pelvera.XPlica
	Public Enum EvalTypeEnum

		Expired

		Eval

		Full

		NFRLicense

		MultiServer

	End Enum
End Namespace
