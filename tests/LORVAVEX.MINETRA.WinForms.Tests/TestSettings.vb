' Windows Forms under Mono keeps one toolkit thread: the form tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
