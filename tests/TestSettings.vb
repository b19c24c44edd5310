' The tests share the library's globals, the working folder and the OUT stand-ins, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
