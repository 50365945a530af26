' The jobs share the programs' global configuration (LORVAVEX.EVRERA.GLOBAL), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
