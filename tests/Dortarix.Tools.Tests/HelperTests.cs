/*
 * Tests static helpers: AES string encryption, a call-capacity calculator with GCD, Analysis
 * Services connection-string handling, RadVision error text, a sequencer, COM registration, and
 * the classification of SQL errors for retries. SqlException has no public constructor, so
 * SqlError builds real instances by reflection, letting DBStorage's decisions be tested by error
 * number alone.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;
using Dortarix.Tools.Storage;
using Xunit;

namespace Dortarix.Tools.Tests
{
    public class HelperTests
    {
        [Fact]
        public void AesRoundTripsAConnectionString()
        {
            string plain = "Data Source=db;Initial Catalog=Runtime;User Id=sa;Password=x";
            // This overload uses the built-in key.
            string encrypted = AESHelper.EncryptString("Server=db;Password=x");
            Assert.NotEqual("Server=db;Password=x", encrypted);
            Assert.Equal("Server=db;Password=x", AESHelper.DecryptConnectionString(encrypted));
            // A connection string that was never encrypted passes through DecryptConnectionString
            // unchanged, so the method accepts either form.
            Assert.Equal(plain, AESHelper.DecryptConnectionString(plain));
            // The key is 32 bytes and the IV 16, the sizes AES-256 uses.
            byte[] key = Enumerable.Range(1, 32).Select(i => (byte)i).ToArray();
            byte[] iv = Enumerable.Range(1, 16).Select(i => (byte)i).ToArray();
            Assert.Equal("secret", AESHelper.DecryptString(AESHelper.EncryptString("secret", key, iv), key, iv));
            // An empty string throws ArgumentNullException, not only null.
            Assert.Throws<ArgumentNullException>(() => AESHelper.EncryptString(""));
        }

        [Fact]
        public void CallCapacityGrowsByTenPercentAndSplitsByWeight()
        {
            // By the expected values, 10 + 15 + 5 = 30 grown by ten percent gives 33.
            Assert.Equal(33, CalculatorHelper.CalculateMaxNumberOfCallsPark(10, 15, 5, 0, 1, 1, 1));
            // With the last three arguments 3, 1, 3 the 33 is split down to 11, a third of it.
            Assert.Equal(11, CalculatorHelper.CalculateMaxNumberOfCallsPark(10, 15, 5, 0, 3, 1, 3));
            // A zero last argument yields 0.
            Assert.Equal(0, CalculatorHelper.CalculateMaxNumberOfCallsPark(10, 15, 5, 0, 2, 1, 0));
            // The GCD of 12, 18 and 30 is 6.
            Assert.Equal(6, CalculatorHelper.GCD(new[] { 12, 18, 30 }));
        }

        [Fact]
        public void AnalysisServicesConnectionStrings()
        {
            string host, db;
            // Spaces around keys and values are trimmed, and the Provider part is ignored.
            AnalysisServicesHelper.GetConnectionData("Provider=MSOLAP; Data Source = olap1 ;Initial Catalog=Cube", out host, out db);
            Assert.Equal("olap1", host);
            Assert.Equal("Cube", db);
            // The host and the database name are trimmed before they are joined.
            Assert.Equal("Data Source=olap1;Initial Catalog=Cube", AnalysisServicesHelper.GetConnectionString(" olap1", "Cube "));
            // The Initial Catalog part and its separator are removed even when it comes first.
            Assert.Equal("Data Source=olap1", AnalysisServicesHelper.StripDBName("Initial Catalog=Cube;Data Source=olap1"));
        }

        [Fact]
        public void RadVisionErrorTextAndSequencer()
        {
            Assert.Equal("Parameter value invalid", RadVisionUtils.GetRadvisionErrorMessage(-3));
            // With (1, 5) the first read of Number gives 6 and the next gives 7, so each read
            // advances the sequence.
            var sequencer = new Sequencer(1, 5);
            Assert.Equal(6, sequencer.Number);
            Assert.Equal(7, sequencer.Number);
        }

        [Fact]
        public void ComRegistrationAnswersFalseWhereItCannotRun()
        {
            // Both a null list and a file that does not exist return false instead of throwing.
            Assert.False(COMHelper.RegisterForCOM(null, null));
            Assert.False(COMHelper.RegisterForCOM(new[] { "Missing.dll" }, null));
        }

        private static SqlException SqlError(int number)
        {
            // SqlErrorCollection is created through its non-public parameterless constructor.
            var errors = (SqlErrorCollection)typeof(SqlErrorCollection).GetConstructor(BindingFlags.NonPublic | BindingFlags.Instance, null, Type.EmptyTypes, null).Invoke(null);
            // The non-public SqlError constructor with the fewest parameters is chosen, and its
            // arguments are then filled by type.
            ConstructorInfo errorCtor = typeof(SqlError).GetConstructors(BindingFlags.NonPublic | BindingFlags.Instance).OrderBy(c => c.GetParameters().Length).First();
            // Every int parameter gets the error number, every string gets "error", other value
            // types get their default and reference types get null.
            object[] args = errorCtor.GetParameters().Select(p => p.ParameterType == typeof(int) ? (object)number : p.ParameterType == typeof(string) ? "error" : p.ParameterType.IsValueType ? Activator.CreateInstance(p.ParameterType) : null).ToArray();
            typeof(SqlErrorCollection).GetMethod("Add", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(errors, new[] { errorCtor.Invoke(args) });
            // The internal static CreateException wraps the collection into a SqlException; the
            // second argument is a server version string.
            return (SqlException)typeof(SqlException).GetMethod("CreateException", BindingFlags.NonPublic | BindingFlags.Static, null, new[] { typeof(SqlErrorCollection), typeof(string) }, null).Invoke(null, new object[] { errors, "11.0" });
        }

        [Fact]
        public void TransientSqlErrorsAreRetriedAndOthersAreNot()
        {
            // Number 1205 counts as transient and 2627 does not, while -2 is read as a timeout.
            Assert.True(DBStorage.IsSQLExceptionTransient(SqlError(1205)));
            Assert.True(DBStorage.IsTimeout(SqlError(-2)));
            Assert.False(DBStorage.IsSQLExceptionTransient(SqlError(2627)));
            // With the same arguments 1 and 3, the transient error is retried and the other is
            // not.
            Assert.True(DBStorage.RetryDBOperation(SqlError(1205), 1, 3));
            Assert.False(DBStorage.RetryDBOperation(SqlError(2627), 1, 3));
        }
    }
}
