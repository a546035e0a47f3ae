' The library keeps its logger in one shared BaseKit.Logger: test classes run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
