using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;
using Xunit;

namespace Valnovex.SP3D.Content.Support.Symbols.Tests
{
    public class BomTests
    {
        private static string Describe(string partName, HangerComponentSymbolDefinition bom)
        {
            return ((ICustomHgrBOMDescription)bom).BOMDescription(new Placed(partName).Component);
        }

        [Theory]
        [InlineData("Constant-05", typeof(ConstantBOM), "KHD 05.150.20")]
        [InlineData("FSG-05", typeof(FSGBOM), "FSG 05.100.0750-012.0.1.1")]
        [InlineData("LAW-1", typeof(LAWBOM), "LAW 12.1")]
        [InlineData("MSN-50", typeof(MSNBOM), "MSN 0050.012.500.002-1.3")]
        [InlineData("SSB-10", typeof(SSBBOM), "SSB 0003.02.0800.4")]
        [InlineData("Shoe-100", typeof(ShoeBOM), "SH.0100.100-2.2")]
        [InlineData("ZLV-1", typeof(ZLVBOM), "ZLV 07.250-2.1")]
        [InlineData("ZRM-1", typeof(ZRMBOM), "ZRM 03.0850-2")]
        [InlineData("ZZF-1", typeof(ZZFBOM), "ZZF.0250.16-37.2")]
        public void BomDescription_IsBuiltFromPartAndOccurrence(string part, System.Type bomClass, string expected)
        {
            // The BOM is created from its type by reflection, as the host does from a part's BOM
            // class name, so one test body covers every class in the rows.
            var bom = (HangerComponentSymbolDefinition)System.Activator.CreateInstance(bomClass);
            Assert.Equal(expected, Describe(part, bom));
            Assert.Null(bom.ToDoListMessage);
        }

        [Theory]
        // ZZF-1 has a figure number, size and length but no finish, ULGV, rod diameter or travel;
        // LAW-1 has no size.
        [InlineData(typeof(ZRMBOM), "ZZF-1", ToDoMessageTypes.ToDoMessageWarning, "Error in BOMDescription of ZRMBOM.cs.")]
        [InlineData(typeof(ConstantBOM), "ZZF-1", ToDoMessageTypes.ToDoMessageError, "Error in BOMDescription of ConstantBOM.cs")]
        [InlineData(typeof(ZZFBOM), "LAW-1", ToDoMessageTypes.ToDoMessageWarning, "Error in BOMDescription of ZZFBOM.cs")]
        public void MissingProperty_GivesTheMessageAndAnEmptyDesignation(System.Type bomClass, string part, ToDoMessageTypes type, string text)
        {
            var bom = (HangerComponentSymbolDefinition)System.Activator.CreateInstance(bomClass);

            // A missing value should give an empty string rather than an exception, with the
            // message type and text set per class as in the rows.
            Assert.Equal("", Describe(part, bom));
            Assert.Equal(type, bom.ToDoListMessage.Type);
            Assert.Equal(text, bom.ToDoListMessage.Text);
        }

        [Fact]
        public void FsgLengthOutOfRange_IsClampedWrittenBackAndWarned()
        {
            var placed = new Placed("FSG-05", ("Length", 1.5));
            var bom = new FSGBOM();

            // A length of 1.5 is above the 1.2 limit, so the designation carries 1200 where the
            // default FSG-05 row above carries 0750.
            Assert.Equal("FSG 05.100.1200-012.0.1.1", bom.BOMDescription(placed.Component));
            Assert.Equal("Length of the strut must be between 500 mm and 1200 mm", bom.ToDoListMessage.Text);
            var length = (Valnovex.SP3D.Common.Middle.PropertyValueDouble)placed.Component.GetPropertyValue("IJOAHgrOccLength", "Length");
            // The clamped 1.2 is written back to the occurrence in metres and compared to 9
            // decimal places.
            Assert.Equal(1.2, length.PropValue.Value, 9);
        }
    }
}
