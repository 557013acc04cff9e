namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public enum MoveProcessResult
	{
		NotSpecified = -1,
		Incomplete,
		Complete,
		Terminated,
		// The names 027's other-version move dialog (MoveFilesForm) reads the result by: documents moved (the move
		// completed) or not.
		DocumentsWereMoved = Complete,
		NoDocumentsWereMoved = Incomplete,
		// The names 027's other-version activity viewer (ActivityLogView) reads a run's overall result by.
		Unknown = NotSpecified,
		Success = Complete,
		SuccessWithError = Incomplete,
		Fail = Terminated,
		// The names 027's other-version activity viewer (MappingWizard.ActivityLogExporter) reads a move's result by.
		Succeed = Complete,
		SucceedWithWarning = Incomplete,
		Failed = Terminated,
		// and the results viewer (Pelvera/Dockit/UIManagement/TaskActivityViewer) a site connection's result.
		PartiallySucceed = Incomplete
	}
}
