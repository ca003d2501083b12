// The tests share one running site and one database, and some change seeded rows for a while
// (agreements, gateways, the default skin): they run one at a time.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]
