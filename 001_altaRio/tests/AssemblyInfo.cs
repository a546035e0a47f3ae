// Registro keeps one static list of events: test classes run one at a time.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]
