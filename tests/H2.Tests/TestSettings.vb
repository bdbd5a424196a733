Imports Xunit

' Mono loads classes on several threads poorly (the test host was seen to crash in class loading when test
' classes ran side by side), so the tests run one class at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
