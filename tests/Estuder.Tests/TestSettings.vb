' The tests share the program's GLOBAL configuration and user, so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
