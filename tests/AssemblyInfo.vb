' The designer keeps its settings, session and licence tables in shared state, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
