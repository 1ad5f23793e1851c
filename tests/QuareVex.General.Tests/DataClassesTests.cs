/*
 * Tests QuareVex data classes and helpers: data-warehouse lookups, a holiday table, queue-context
 * limits, an address-type data model, composable search filters, property caching modes, location
 * storage, a business-outcome tree, address parsing, Facebook post JSON, enum extensions,
 * exception and container serialization, and instance connection-string encryption.
 * Isolated.Serialize and Isolated.Deserialize round-trip objects so tests can check what survives
 * transport. Most objects are built in memory; location storage runs under the context set by
 * HostingHelper with a BackEndStandIn component.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web.Script.Serialization;
using Dortarix.QuareVex.General.Calendar;
using Dortarix.QuareVex.General.OneSocket;
using Dortarix.QuareVex.General.Serialization;
using Dortarix.QuareVex.General.Statistics.Serialization;
using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.QuareVex.General.Throttling;
using Dortarix.Tools;
using Xunit;
using DW = Dortarix.QuareVex.General.DataWarehouse.DataWarehouse;

namespace Dortarix.QuareVex.General.Tests
{
    public class DataClassesTests
    {
        private static AnalysisService Analysis(string dwSource, string asSource, params DataWarehouseInstance[] instances)
        {
            // dwSource is passed both as the first argument and as the last, and the warehouse and
            // cube names are fixed at "DW" and "AS".
            return new AnalysisService(dwSource, "DW", "u", "p", "AS", asSource, "http://pump", "u", "p", "dom", instances.ToList(), dwSource);
        }

        [Fact]
        public void DataWarehouseFindsTheAnalysisServiceOfASourceOrInstance()
        {
            var one = Analysis("dw1", "as1", new DataWarehouseInstance { InstanceID = 1, InstanceName = "Sales", IsDefault = false });
            var two = Analysis("dw2", "as2", new DataWarehouseInstance { InstanceID = 2, InstanceName = "sales", IsDefault = true });
            var services = new Dictionary<int, AnalysisService> { { 1, one }, { 2, two } };

            // The lookup matches both the analysis source and the "AS" name, so "as2" leads to the
            // second service.
            Assert.Same(two, DW.GetAssociatedAS(services, "as2", "AS"));
            Assert.Same(one, DW.GetAssociatedDW(services, "dw1", "DW"));
            // The source matches but the name "Other" does not, so the result is null.
            Assert.Null(DW.GetAssociatedDW(services, "dw1", "Other"));
            // The default instance wins over an earlier entry that only holds the name.
            Assert.Same(two, DW.GetAssociatedDW(services, "SALES"));
            Assert.Empty(DW.GetAssociatedDW(services, "none").DWInstances);
        }

        [Fact]
        public void HolidayTableFindsHolidaysByNameOrIdAndYear()
        {
            var days = new DaySetList();
            // The columns are name, id, day, month and year; with DBNull as year the row matches
            // that day in every year.
            days.Tables[0].Rows.Add("Bank's Days", 4, 25, 12, DBNull.Value);
            // This row has a year, so it matches only in that year.
            days.Tables[0].Rows.Add("Bank's Days", 4, 1, 5, 2026);

            // With a null id, rows are picked by name.
            var byName = new HolidayTable(days, "Bank's Days", null);
            Assert.True(byName.isHoliday(new DateTime(2026, 12, 25), null));
            Assert.True(byName.isHoliday(new DateTime(2031, 12, 25), null));
            Assert.True(byName.isHoliday(new DateTime(2026, 5, 1), null));
            Assert.False(byName.isHoliday(new DateTime(2027, 5, 1), null));
            Assert.False(byName.isHoliday(new DateTime(2026, 12, 24), null));

            // With id "4" the rows are found by id, so the name "ignored" does not matter.
            Assert.True(new HolidayTable(days, "ignored", "4").isHoliday(new DateTime(2026, 5, 1), null));
            // No row has id 5, and the name is null, so nothing matches.
            Assert.False(new HolidayTable(days, null, "5").isHoliday(new DateTime(2026, 5, 1), null));
            // A null DaySetList gives false instead of an exception.
            Assert.False(new HolidayTable(null, "Bank's Days", null).isHoliday(new DateTime(2026, 12, 25), null));
        }

        [Fact]
        public void QueueContextRefusesPrioritiesOutOfRange()
        {
            var context = new QueueContext(0.5, 7);
            Assert.True(context.IsRequiredAgent);
            context.Priority = 1;
            context.ListPriority = 255;

            // Priority must lie between 0 and 1: 1.5, -0.1 and NaN are refused while 1 is
            // accepted; ListPriority accepts 255 but refuses 256 and -1.
            Assert.Throws<ArgumentOutOfRangeException>(() => new QueueContext(1.5, null));
            Assert.Throws<ArgumentOutOfRangeException>(() => new QueueContext(-0.1, 0));
            Assert.Throws<ArgumentOutOfRangeException>(() => context.Priority = double.NaN);
            Assert.Throws<ArgumentOutOfRangeException>(() => context.ListPriority = 256);
            Assert.Throws<ArgumentOutOfRangeException>(() => context.ListPriority = -1);
            // The refused assignments left the earlier values in place.
            Assert.Equal(1, context.Priority);
            Assert.Equal(255, context.ListPriority);
        }

        [Fact]
        public void AddressTypeRuleDataModelLinksTimeZonesToTheirAddressType()
        {
            var paris = TimeZoneInfo.CreateCustomTimeZone("Zone+1", TimeSpan.FromHours(1), "Zone+1", "Zone+1");
            var lima = TimeZoneInfo.CreateCustomTimeZone("Zone-5", TimeSpan.FromHours(-5), "Zone-5", "Zone-5");
            // Each key is an address type id mapped to its time zones; type 4 has none.
            var model = AddressTypeRule.CreateDataModel(new Dictionary<int, IEnumerable<TimeZoneInfo>>
            {
                { 3, new[] { paris, lima } },
                { 4, new TimeZoneInfo[0] },
            });

            // One rule row is made per address type, including type 4 with no zones, while zone
            // rows exist only for type 3, each keyed by type id and zone Id.
            Assert.Equal(2, model.AddressTypeRule.Rows.Count);
            Assert.Equal(new[] { "3:Zone+1", "3:Zone-5" },
                model.TimeZone.Rows.Cast<System.Data.DataRow>().Select(r => r["AddressTypeID"] + ":" + r["TimeZoneID"]));
            // The AddressTypeRule_TimeZone relation ties type 3's rule row to its two zone rows.
            Assert.Equal(2, model.AddressTypeRule.Rows[0].GetChildRows("AddressTypeRule_TimeZone").Length);
            // A null dictionary yields a model with empty tables.
            Assert.Empty(AddressTypeRule.CreateDataModel(null).TimeZone.Rows);
        }

        [Serializable]
        private class Even : SearchFilter<int>
        {
            public Func<int, bool> Filter { get { return x => x % 2 == 0; } }
        }

        [Serializable]
        private class Positive : SearchFilter<int>
        {
            public Func<int, bool> Filter { get { return x => x > 0; } }
        }

        [Fact]
        public void SearchFiltersCombineWithAndOr()
        {
            // The Or list also holds FalseSearchFilter, which never accepts anything and so does
            // not change the result.
            var and = new AndSearchFilter<int>(new Even(), new Positive());
            var or = new OrSearchFilter<int>(new Even(), new Positive(), BoolSearchFilter<int>.FalseSearchFilter);

            // -2 is even but not positive, 1 and 3 are positive but odd, so only 2 and 4 pass both
            // filters.
            Assert.Equal(new[] { 2, 4 }, new[] { -2, 1, 2, 3, 4 }.Where(and.Filter));
            // -2 passes as even, 1 as positive and 2 as both; -1 passes neither.
            Assert.Equal(new[] { -2, 1, 2 }, new[] { -2, -1, 1, 2 }.Where(or.Filter));
            Assert.True(and.NeutralOperator);
            // TrueSearchFilter lets -1 through although it is neither even nor positive.
            Assert.True(new OrSearchFilter<int>(new Even(), BoolSearchFilter<int>.TrueSearchFilter).Filter(-1));
            // Sent to a remote ServerManager, a filter must survive serialization.
            var copy = Isolated.Deserialize<AndSearchFilter<int>>(Isolated.Serialize(new AndSearchFilter<int>(or, BoolSearchFilter<int>.TrueSearchFilter)));
            Assert.Equal(new[] { -2, 1, 2 }, new[] { -2, -1, 1, 2 }.Where(copy.Filter));
        }

        [Fact]
        public void PropertyControllerWritesBackByCacheMode()
        {
            var set = new PropertySet();
            set.SetProperty("a", 1);
            // Flushing moves the value into Cache and empties Dirty.
            set.FlushProperties();
            Assert.Empty(set.Dirty);
            Assert.Equal(1, set.Cache["a"]);

            // FullCache: a write waits for Flush, a read does not drop it, Flush sends it once.
            var full = new PropertyController(set) { CacheType = PropertyController.CacheTypeType.FullCache };
            // LoadProperties reads the current value 1 into the controller.
            full.LoadProperties("a");
            full["a"] = 2;
            Assert.Equal(2, full["a"]);
            // Before Flush the set still holds 1.
            Assert.Equal(1, set.GetProperty("a"));
            full.Flush();
            Assert.Equal(2, set.Cache["a"]);
            Assert.Empty(set.Dirty);
            set.SetProperty("a", 3);
            // The controller has no new write since its last Flush, so this Flush does not
            // overwrite the 3 set directly.
            full.Flush();
            Assert.Equal(3, set.GetProperty("a"));

            // ReadCache writes through at once; NoCache goes straight to the set.
            var read = new PropertyController(set) { CacheType = PropertyController.CacheTypeType.ReadCache };
            read["b"] = 5;
            Assert.Equal(5, set.GetProperty("b"));
            // SetProperties writes several values at once, and reading through the controller
            // gives the new 6.
            read.SetProperties(new Hashtable { { "b", 6 } });
            Assert.Equal(6, read["b"]);
            // A controller with no CacheType set writes straight to the set.
            new PropertyController(set)["c"] = 7;
            Assert.Equal(7, set.GetProperty("c"));
        }

        [Fact]
        public void LocationStorageKeepsAnUpdatedLocationAsAComponent()
        {
            // The hosting context is set before the storage is created.
            HostingHelper.SetSystemContext();
            var storage = new LocationStorage((int)EntityType.QuareVexScriptEngine);
            storage.UpdateSystemLocation("Data Source=127.0.0.1", "", new Hashtable { { 2006, new BackEndStandIn.StandInComponent(2006, "http://127.0.0.1:5/") } });
            storage.UpdateComponentLocation(2006, "http://127.0.0.1:6/");
            storage.UpdateComponentLocation(7, "http://127.0.0.1:7/");

            // GetComponentLocation returns the updated port 6 URL, but GetComponentIPEndPoint
            // still gives port 5 from the registered component.
            Assert.Equal(new[] { "http://127.0.0.1:6/" }, storage.GetComponentLocation(2006));
            Assert.Equal(5, storage.GetComponentIPEndPoint(2006, Dortarix.Tools.IPVersion.IPv4)[0].Port);
            // Component 7 is not in the system table, yet its updated location is still kept.
            Assert.Equal(new[] { "http://127.0.0.1:7/" }, storage.GetComponentLocation(7));
            // An id with no registration and no update gives null.
            Assert.Null(storage.GetComponentPhysicalHostComplete(8, Dortarix.Tools.IPVersion.IPv4));
        }

        [Fact]
        public void BusinessOutcomeTreeFindsNestedNodes()
        {
            var root = new BusinessOutcomeNode(1, "root", false);
            var sale = new BusinessOutcomeNode(2, "sale", false);
            var upsell = new BusinessOutcomeNode(3, "upsell", true);
            sale.AddChild(upsell);
            root.AddChild(new BusinessOutcomeNode(4, "no sale", true));
            // AddChildFirst puts sale before the "no sale" node added earlier, as Children.Get(0)
            // shows.
            root.AddChildFirst(sale);

            // GetNode searches below direct children, finding upsell through sale.
            Assert.Same(upsell, root.GetNode(3));
            Assert.Same(sale, root.Children.Get(0));
            // The root's own id is not matched; only the nodes below it are searched.
            Assert.Null(root.GetNode(1));
            Assert.Null(root.GetNode(9));
        }

        [Fact]
        public void MessageUtilsParsesAddresses()
        {
            Assert.Equal("Ann Lee", MessageUtils.GetDisplayName("\"Ann Lee\" <ann@example.com>"));
            // An address in angle brackets with no name before it has no display name.
            Assert.Null(MessageUtils.GetDisplayName("<ann@example.com>"));
            Assert.Equal("ann@example.com", MessageUtils.GetAddress("Ann <ann@example.com>"));
            // A missing closing bracket still yields the address.
            Assert.Equal("ann@example.com", MessageUtils.GetAddress("Ann <ann@example.com"));
            const string list = "\"Ann Lee\" <ann@example.com>, bob@example.org";
            Assert.Equal("ann@example.com, bob@example.org", MessageUtils.GetEmailAddresses(list));
            // Names are quoted and joined with ", ", and an entry with no name adds an empty pair
            // of quotes.
            Assert.Equal("\"Ann Lee\", \"\"", MessageUtils.GetEmailDisplayNames(list));
            // Text with no address gives null, not an empty string.
            Assert.Null(MessageUtils.GetEmailAddresses("no address here"));
        }

        [Fact]
        public void FacebookPostReadsItsJson()
        {
            const string json = @"{""id"":""10_20"",""from"":{""id"":""10"",""name"":""Shop""},
                ""message"":""Hello"",""created_time"":""2026-12-01T10:00:00Z"",""full_picture"":""http://p/1.jpg"",
                ""comments"":{""data"":[{""id"":""30"",""from"":{""id"":""40"",""name"":""Ann""},""message"":""Hi"",
                ""like_count"":2,""can_remove"":true,""attachment"":{""media"":{""image"":{""src"":""http://p/2.jpg""}}}}]}}";
            // JavaScriptSerializer turns the JSON into nested dictionaries, the form
            // OneFacebookPost reads.
            var post = new OneFacebookPost(new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(json));

            Assert.Equal("10_20", post.ID);
            Assert.Equal("Shop", post.From.Name);
            Assert.Equal("Hello", post.Message);
            // created_time is read as UTC.
            Assert.Equal(new DateTime(2026, 12, 1, 10, 0, 0, DateTimeKind.Utc), post.CreatedTime);
            Assert.Equal("http://p/1.jpg", post.Picture);
            // The JSON has no "to" key, so To stays null.
            Assert.Null(post.To);
            var comment = Assert.Single(post.Comments);
            Assert.Equal("Ann", comment.From.Name);
            Assert.Equal(2, comment.LikeCount);
            Assert.True(comment.CanRemove);
            // A comment's picture comes from attachment.media.image.src, while the post's picture
            // comes from full_picture.
            Assert.Equal("http://p/2.jpg", comment.Picture);
        }

        [Fact]
        public void GeneralExtensionsClassifyAndJoin()
        {
            Assert.Equal(SessionEventReason.Busy, CallControlException.ExceptionType.CallControlDeviceBusy.ConvertToSessionEventReason());
            Assert.Equal(SessionEventReason.NoAnswer, CallControlException.ExceptionType.SwitchingNoAnswer.ConvertToSessionEventReason());
            Assert.True(ServiceType.OutboundPreview.IsOutboundService());
            // OutboundPreview counts as outbound but not predictive-like, while the OutboundIVR
            // session type does.
            Assert.False(ServiceType.OutboundPreview.IsPredictiveLike());
            Assert.True(SessionType.OutboundIVR.IsPredictiveLike());
            // ToCSV joins with the given separator and gives an empty string for no items.
            Assert.Equal("1;2;3", new[] { 1, 2, 3 }.ToCSV(';'));
            Assert.Equal(string.Empty, new int[0].ToCSV());
            // A time zone is written as its Id in single quotes, not its display name "Z".
            Assert.Equal("'Zone+1'", new[] { TimeZoneInfo.CreateCustomTimeZone("Zone+1", TimeSpan.FromHours(1), "Z", "Z") }.ToCSV());
        }

        [Fact]
        public void TypedExceptionsKeepTypeAndCodeThroughBinaryFormatter()
        {
            var exceptions = new Exception[]
            {
                new CallControlException(CallControlException.ExceptionType.SwitchingBusy, 3),
                new RadVisionException("Dial", 42),
                new BaseServiceException((BaseServiceExceptionType)2),
                new ServerManagerException(ServerManagerExceptionType.AgentAlreadyLoggedIn, "twice"),
                new RouterServiceException((RouterServiceException.ExceptionType)1),
                new ListManagementException((ListManagementException.ExceptionType)1),
                new ScriptEngineException((ScriptEngineException.ExceptionType)1, "script"),
                new SessionManagerException((SessionManagerException.ExceptionType)1),
                new MailControlException((MailControlException.ExceptionType)1),
                new MessageControlException((MessageControlExceptionType)1),
                new ListenInException(ListenInExceptionType.NoCurrentCall),
                new SocialException((SocialExceptionType)0),
                new ScreenRecordingException(ScreenRecordingExceptionType.NoAvailableGateways),
                new OneSocketException(OneSocketExceptionType.UnspecifiedIPVersion, "v?"),
                new StatisticsException((StatisticsExceptionError)1, "stats"),
                new ServerBusyException("gate", 5, 2.5, 10, 1),
                new MaxQueueSizeReachedException("gate", 10),
            };
            // Each exception is round-tripped while typed only as Exception.
            var copies = exceptions.Select(exception => Isolated.Deserialize<Exception>(Isolated.Serialize(exception))).ToArray();
            for (int i = 0; i < exceptions.Length; i++)
            {
                // The concrete type, ToString output and Message all survive.
                Assert.IsType(exceptions[i].GetType(), copies[i]);
                Assert.Equal(exceptions[i].ToString(), copies[i].ToString());
                Assert.Equal(exceptions[i].Message, copies[i].Message);
            }
            // Fields specific to each type survive too, such as RVError, Type, ExpectedWaitingTime
            // and ExceptionCode.
            Assert.Equal(42, ((RadVisionException)copies[1]).RVError);
            Assert.Equal(CallControlException.ExceptionType.SwitchingBusy, ((CallControlException)copies[0]).Type);
            Assert.Equal(2.5, ((ServerBusyException)copies[15]).ExpectedWaitingTime);
            Assert.Equal((StatisticsExceptionError)1, ((StatisticsException)copies[14]).ExceptionCode);
            // GetCode gives the enum type name and member name joined by a colon.
            Assert.Equal("ScreenRecordingExceptionType:NoAvailableGateways", ((ScreenRecordingException)copies[12]).GetCode());
        }

        [Fact]
        public void BinaryContainerAndScriptArgumentCarryTheirValues()
        {
            var container = Isolated.Deserialize<BinaryContainer>(Isolated.Serialize(new BinaryContainer(new ArrayList { "x", 2 })));
            // The ArrayList payload comes back equal, and a null payload gives a null Value.
            Assert.Equal(new ArrayList { "x", 2 }, (ArrayList)container.Value);
            Assert.Null(new BinaryContainer(null).Value);

            var urls = new Dictionary<string, string> { { "api", "http://127.0.0.1/api" } };
            var argument = new ScriptConstructorArgument(ScriptType.Queue, null, "script.xml", "config.xml", "domain", urls);
            // GetBytes and GetInstance round-trip the argument, and an empty byte array gives
            // null.
            var copy = ScriptConstructorArgument.GetInstance(argument.GetBytes());
            Assert.Equal(ScriptType.Queue, copy._scriptType);
            Assert.Equal("script.xml", copy._scriptURL);
            Assert.Equal("http://127.0.0.1/api", copy._discoveryApiUrl["api"]);
            Assert.Null(ScriptConstructorArgument.GetInstance(new byte[0]));
        }

        [Fact]
        public void InstancesEncryptTheirConnectionStringsWhenSerialized()
        {
            const string plain = "Data Source=db1;Initial Catalog=Provisioning";
            const string runtime = "Data Source=db1;Initial Catalog=Runtime";
            // One connection string is passed already encrypted and another as null.
            var instance = new InstanceEx("Main", plain, AESHelper.EncryptString(plain), plain, null,
                true, false, true, false, IPVersion.IPv4, "http://reports", "user", "pw", "dom",
                InstanceState.Running, new DateTime(2026, 12, 1), runtime);
            // The name is stored in lower case.
            Assert.Equal("main", instance.Name);
            Assert.Equal(plain, instance.LoggingConnection);

            var bytes = Isolated.Serialize(instance);
            // The serialized bytes contain no "Initial Catalog", so no connection string is
            // written as plain text.
            Assert.DoesNotContain("Initial Catalog", Encoding.UTF8.GetString(bytes));
            // Deserialized as the base Instance, the object is still an InstanceEx, its connection
            // strings read back as plain text, and the null one stays null.
            var copy = Isolated.Deserialize<Instance>(bytes);
            Assert.IsType<InstanceEx>(copy);
            Assert.Equal(plain, copy.ProvisioningConnection);
            Assert.Equal(runtime, copy.RuntimeConnection);
            Assert.Null(copy.HistoricalReportingConnection);
            Assert.Equal(InstanceState.Running, ((InstanceEx)copy).InstanceState);
            // A plain Instance also gets its ReportingConnection back after a round trip.
            Assert.Equal(plain, Isolated.Deserialize<Instance>(Isolated.Serialize(new Instance("x", plain, plain, plain, plain, false, false, false, false, IPVersion.IPv4))).ReportingConnection);
        }
    }
}
