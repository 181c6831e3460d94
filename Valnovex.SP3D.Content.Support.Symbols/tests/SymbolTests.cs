using System;
using System.Linq;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;
using Xunit;

namespace Valnovex.SP3D.Content.Support.Symbols.Tests
{
    public class SymbolTests
    {
        private static void AssertAt(Position p, double x, double y, double z)
        {
            Assert.Equal(x, p.X, 6); Assert.Equal(y, p.Y, 6); Assert.Equal(z, p.Z, 6);
        }

        /// <summary>
        /// Takes the midpoint of the extremes rather than a mean, so uneven point spacing does not
        /// shift it; points at Z 0.1, 0.15 and 0.3 give 0.2.
        /// </summary>
        private static double Middle(object geometry, Func<Position, double> along)
        {
            var values = ((Geometry3d)geometry).Points.Select(along).ToList();
            return (values.Min() + values.Max()) / 2;
        }

        [Fact]
        public void GripClamp_PlacesHoleBelowTheTopAndBuildsRodsAndPlates()
        {
            var placed = new Placed("GripClamp-100");
            var symbol = new GripClamp();
            var outputs = placed.Run(symbol);

            Assert.Null(symbol.ToDoListMessage);
            // The expected Z is 0.2 - 0.03 = 0.17, the top height less an offset, as the test name
            // says.
            AssertAt(Placed.Port(outputs, "Hole").Origin, 0, 0, 0.2 - 0.03);
            Assert.Equal(11, outputs.Count);
            // The top plate stands on the pipe and reaches Height1.
            Assert.Equal(0.2, ((Geometry3d)outputs["GripClampTopPlate"]).Points.Max(p => p.Z), 6);
            ((ICustomWeightCG)symbol).EvaluateWeightCG(placed.Component);
            // The expected CG Z of 0.1 is half of the 0.2 height checked above.
            Assert.Equal(1.5, placed.Component.Weight);
            AssertAt(placed.Component.CenterOfGravity, 0, 0, 0.1);
        }

        [Fact]
        public void GripClamp_BottomPlateWiderThanThePipe_GivesItsError()
        {
            var placed = new Placed("GripClamp-100");
            // Width2 0.25 is set on the catalog part, not the occurrence; the bottom plate
            // projection is then expected to be missing.
            placed.Part.SetPropertyValue(0.25, "IJUAhsWidth2", "Width2");
            var symbol = new GripClamp();
            var outputs = placed.Run(symbol);

            Assert.Equal(ToDoMessageTypes.ToDoMessageError, symbol.ToDoListMessage.Type);
            Assert.Equal("Error in LoadGripclampData", symbol.ToDoListMessage.Text);
            Assert.False(outputs.ContainsKey("GripClampBotPlateProj1"));
        }

        [Fact]
        public void OneStdOneHole_PutsThePortOnThePlateCentreAndTurnsTheHole()
        {
            var outputs = new Placed("Plate-OneHole").Run(new OneStdOneHole());

            AssertAt(Placed.Port(outputs, "Port1").Origin, 0.1, 0.05, 0.01);
            var hole = Placed.Port(outputs, "Hole1");
            AssertAt(hole.Origin, 0.05, 0.02, 0.005);
            // A hole Z axis of -1 means the hole port faces down, turned over from the plate.
            Assert.Equal(-1, hole.ZAxis.Z, 6);
        }

        [Fact]
        public void Plate_WithRoundedCorners_KeepsItsArcsInThePlate()
        {
            var placed = new Placed("Plate-OneHole");
            foreach (var c in new[] { "TL", "TR", "BL", "BR" })
            {
                // Each corner gets type 7 and a 0.02 radius, which is added as a new property
                // because the part does not have it yet.
                placed.Part.SetPropertyValue(7.0, "IJUAhs" + c + "Corner", c + "CornerType");
                placed.Part.AddProperty("IJUAhs" + c + "Corner", c + "CornerRadius", new PropertyValueDouble(0.02));
            }
            var points = ((Geometry3d)placed.Run(new OneStdOneHole())["Plate"]).Points.ToList();

            // Width1 0.2, Length1 0.1 and Thickness1 0.01.
            Assert.Equal(0, points.Min(p => p.Z), 9);
            // The arcs must not push any point outside the plate's 0.2 by 0.1 by 0.01 box.
            Assert.Equal(0.01, points.Max(p => p.Z), 9);
            Assert.Equal(0.2, points.Max(p => p.X), 9);
            Assert.Equal(0.1, points.Max(p => p.Y), 9);
        }

        [Fact]
        public void RoutePort_ShiftsTheRoutePortByThePipeChord()
        {
            var outputs = new Placed("Plate-RoutePort").Run(new RoutePort());

            // Diameter 0.2 at 0.06 from the centre line: 0.1 - sqrt(0.01 - 0.0036) = 0.02.
            AssertAt(Placed.Port(outputs, "Route").Origin, 0.15, -0.1 + 0.02, 0.06);
            AssertAt(Placed.Port(outputs, "Port2").Origin, 0.15, 0.075, 0.01);
        }

        [Fact]
        public void TwoStandardPort_LiftsTheSecondPortOntoThePlateAndTurnsIt()
        {
            var outputs = new Placed("Plate-TwoPorts").Run(new TwoStandardPort());

            AssertAt(Placed.Port(outputs, "Port1").Origin, 0.125, 0.125, 0);
            var port2 = Placed.Port(outputs, "Port2");
            // Port2 lies 0.02 straight above Port1.
            AssertAt(port2.Origin, 0.125, 0.125, 0.02);
            // An X axis along +Y shows a quarter turn about Z.
            Assert.Equal(1, port2.XAxis.Y, 6);
            // Assert.IsType requires exactly Projection3d; a derived type would fail.
            Assert.IsType<Projection3d>(outputs["Plate"]);
        }

        [Fact]
        public void VariableTypeB_PlacesPortsFromHeightAndTravel()
        {
            var symbol = new VariableTypeB();
            var outputs = new Placed("Spring-VarB").Run(symbol);

            Assert.Null(symbol.ToDoListMessage);
            // The expected Z is 0.3 / 2 + 0.05 = 0.2, built from the height and travel named in
            // the test.
            AssertAt(Placed.Port(outputs, "Hole").Origin, 0, 0, 0.3 / 2 + 0.05);
            Assert.True(outputs.ContainsKey("Casing"));
            Assert.True(outputs.ContainsKey("ColumnROD"));
        }

        [Fact]
        public void VariableTypeB_CrossPiecesOfTheColumnsCentreFittingStraddleItsMiddle()
        {
            var placed = new Placed("Spring-VarB");
            // The centre type and diameter are added to a Rod-16 part that is fetched separately
            // from the placed spring; the test expects the symbol to see them when it reads that
            // rod.
            var rod = new Valnovex.SP3D.ReferenceData.Middle.Services.CatalogBaseHelper().GetPart("Rod-16");
            rod.AddProperty("IJUAhsRodCenterType", "RodCenterType", new PropertyValueCodelist(4));
            rod.AddProperty("IJUAhsDiameter1", "Diameter1", new PropertyValueDouble(0.04));
            var outputs = placed.Run(new VariableTypeB());

            Func<string, double> midZ = name => Middle(outputs[name], p => p.Z);
            // The two cross pieces should sit equally above and below the rod's middle; for
            // example, pieces at 0.48 and 0.52 average to a rod middle of 0.5.
            Assert.Equal(midZ("ColumnROD"), (midZ("ColumnCenterType1") + midZ("ColumnCenterType2")) / 2, 6);
        }

        [Fact]
        public void VariableTypeB_WithoutSpringRate_StopsWithItsError()
        {
            var placed = new Placed("Spring-VarB");
            // With a zero spring rate the symbol must stop before it builds anything, so the
            // output count is 0.
            placed.Part.SetPropertyValue(0.0, "IJUAhsSpringRate", "SpringRate");
            var symbol = new VariableTypeB();
            var outputs = placed.Run(symbol);

            Assert.Equal(ToDoMessageTypes.ToDoMessageError, symbol.ToDoListMessage.Type);
            Assert.Equal("The Spring Rate must be greater than zero.", symbol.ToDoListMessage.Text);
            Assert.Equal(0, outputs.Count);
        }

        [Fact]
        public void YokeClamp_PutsThePinAtTheRodTakeOut()
        {
            var outputs = new Placed("YokeClamp-150").Run(new YokeClamp());

            AssertAt(Placed.Port(outputs, "Pin").Origin, 0, 0, 0.2);
            Assert.True(outputs.ContainsKey("YokeClampPinCylinder"));
        }

        [Fact]
        public void YokeClamp_PutsItsPadsWhereItsUBoltNutsAre()
        {
            var placed = new Placed("YokeClamp-150");
            // Quantity 1 and locate-by 1 make the clamp build the nut and pad outputs with the _0
            // suffix checked below.
            placed.Part.AddProperty("IJUAhsYokeClamp", "Multi1Qty", new PropertyValueDouble(1));
            placed.Part.AddProperty("IJUAhsYokeClamp", "Multi1LocateBy", new PropertyValueDouble(1));
            var outputs = placed.Run(new YokeClamp());

            // The pads run Length1 along X from the U-bolt position, where the nuts are centred.
            Assert.Equal(0, Middle(outputs["YokeClampNut1_0"], p => p.X), 6);
            // Both pads start at X 0, the nut's centre, and so run only in +X.
            Assert.Equal(0, ((Geometry3d)outputs["YokeClampBlock1_0"]).Points.Min(p => p.X), 6);
            Assert.Equal(0, ((Geometry3d)outputs["YokeClampBlock2_0"]).Points.Min(p => p.X), 6);
        }

        [Fact]
        public void YokeClamp_WithoutLength4_ReportsItAndBuildsNothing()
        {
            var placed = new Placed("YokeClamp-150");
            // Length4 is zeroed on the catalog part; the symbol should then report it and build no
            // outputs.
            placed.Part.SetPropertyValue(0.0, "IJUAhsYokeClamp", "Length4");
            var symbol = new YokeClamp();
            var outputs = placed.Run(symbol);

            Assert.Equal("Length4 Should not be less then or equal to Zero", symbol.ToDoListMessage.Text);
            Assert.Equal(0, outputs.Count);
        }

        [Fact]
        public void SpreaderBeam_TakesWeightAndCgFromTheCatalog()
        {
            var placed = new Placed("SpreaderBeam-1");
            // EvaluateWeightCG is called without Evaluate first, so the weight and CG come from
            // catalog values alone.
            new SpreaderBeam().EvaluateWeightCG(placed.Component);

            Assert.Equal(40, placed.Component.Weight);
            AssertAt(placed.Component.CenterOfGravity, 0.5, 0, 0.05);
        }

        [Fact]
        public void WeightCG_WithMissingValues_UsesZero()
        {
            var placed = new Placed("Plate-RoutePort");
            new RoutePort().EvaluateWeightCG(placed.Component);

            // This part's data gives a weight of 3.2 but no CG values, so every coordinate falls
            // back to 0.
            Assert.Equal(3.2, placed.Component.Weight);
            AssertAt(placed.Component.CenterOfGravity, 0, 0, 0);
        }
    }
}
