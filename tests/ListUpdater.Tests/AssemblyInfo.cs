// The tests share the data root environment variable and the process-wide error log.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]
