' The windows share the driver stand-in and the process environment, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
