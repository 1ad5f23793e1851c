/*
 * Checks the statistical data providers and their tables. An SDPDataTable must keep its type,
 * column list, rows and column types through a serialize and deserialize round trip. Every
 * concrete provider with a parameterless constructor must agree between GetValidVariables and
 * SetSDPVariable. SetSDPVariableList must return false when one variable is invalid, while still
 * keeping the valid ones.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Dortarix.QuareVex.General.Statistics.DataProvider;
using Xunit;

namespace Dortarix.QuareVex.General.Tests
{
    public class StatisticsTests
    {
        [Fact]
        public void SDPDataTableKeepsItsRowsThroughBinaryFormatter()
        {
            var provider = new SkillStatisticalDataProvider { DataProviderIds = new List<int> { 7, 9 } };
            Assert.True(provider.SetSDPVariable(SDPVariable.AgentsReadyCount, true));
            Assert.True(provider.SetSDPVariable(SDPVariable.Name, true));
            // Rows follow DataProviderIds in order, so row 0 has ID 7 and row 1 has ID 9.
            var table = (SDPDataTable)provider.SetToSDPDataTable();
            table.DataTableRows[0][SDPVariable.AgentsReadyCount.ToString()] = 3;
            table.DataTableRows[1][SDPVariable.Name.ToString()] = "Sales";

            // The table goes to bytes and back through Isolated's helpers, then every assertion
            // checks the copy.
            SDPDataTable copy = Isolated.Deserialize<SDPDataTable>(Isolated.Serialize(table));

            Assert.Equal(SDPDataTableType.SkillSDPDT, copy.DataTableType);
            Assert.Equal(new List<SDPVariable> { SDPVariable.AgentsReadyCount, SDPVariable.Name }, copy.Columns);
            Assert.Equal(2, copy.DataTableRows.Count);
            Assert.Equal(7, copy.DataTableRows[0][copy.IDsColumnName]);
            Assert.Equal(3, copy.DataTableRows[0][SDPVariable.AgentsReadyCount.ToString()]);
            Assert.Equal("Sales", copy.DataTableRows[1][SDPVariable.Name.ToString()]);
            // The column keeps its int type after the round trip.
            Assert.Equal(typeof(int), copy.DataTable.Columns[SDPVariable.AgentsReadyCount.ToString()].DataType);
        }
    
        [Fact]
        public void EachDataProviderAcceptsExactlyItsOwnVariables()
        {
            // Reflection finds every non-abstract provider with a parameterless constructor in the
            // provider assembly.
            var providers = typeof(StatisticalDataProvider).Assembly.GetTypes()
                .Where(t => typeof(StatisticalDataProvider).IsAssignableFrom(t) && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null)
                .Select(t => (StatisticalDataProvider)Activator.CreateInstance(t)).ToList();
            // Guards against the reflection query silently finding few or no providers.
            Assert.True(providers.Count >= 10);
            foreach (var provider in providers)
            {
                var valid = provider.GetValidVariables();
                foreach (SDPVariable variable in Enum.GetValues(typeof(SDPVariable)))
                {
                    // SetSDPVariable must return true exactly for the variables listed as valid;
                    // the message names the provider and the variable that failed.
                    Assert.True(valid.ContainsKey(variable) == provider.SetSDPVariable(variable, true), provider.GetType().Name + " " + variable);
                }
            }
        }

        [Fact]
        public void AVariableListIsRefusedWhenOneOfItsVariablesIs()
        {
            var provider = new SkillStatisticalDataProvider();
            // LoginTimeTotal is invalid for a skill provider, so the whole list reports false.
            Assert.False(provider.SetSDPVariableList(new List<SDPVariable> { SDPVariable.AgentsReadyCount, SDPVariable.LoginTimeTotal, SDPVariable.Name }, true));
            // Even though the list reported false, its valid members AgentsReadyCount and Name
            // were still set.
            Assert.Equal(new[] { SDPVariable.AgentsReadyCount, SDPVariable.Name }, provider.GetDataProviderVariables().OrderBy(v => v).ToArray());
            // Passing false removes the listed variables, leaving only AgentsReadyCount.
            Assert.True(provider.SetSDPVariableList(new List<SDPVariable> { SDPVariable.Name }, false));
            Assert.Equal(new[] { SDPVariable.AgentsReadyCount }, provider.GetDataProviderVariables().ToArray());
        }
    }
}
