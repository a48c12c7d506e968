' The add-in keeps its state in modules, as Excel loads one add-in at a time: tests run one by one.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
