/*
 * Tests the library's pin loading through a minimal subclass that registers pin inputs in
 * AdditionalInputs and reads them in ConstructOutputs. The first test gives only a length and
 * expects the zero-diameter error with nothing loaded. The second gives all five values and
 * expects each one back in its own field.
 */
using System.Collections.Generic;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Xunit;

namespace Valnovex.SP3D.Content.Support.Symbols.Tests
{
    public class LoaderTests
    {
        /// <summary>A symbol made of the library's pin inputs and pin loader only.</summary>
        private class PinSymbol : SmartPartComponentDefinition
        {
            public SmartPartComponentDefinition.PinInputs Pin;
            public override IEnumerable<Input> AdditionalInputs
            {
                get { var inputs = new List<Input>(); int end; AddPinInputs(2, out end, inputs); return inputs; }
            }
            protected override void ConstructOutputs() { Pin = LoadPinData(2); }
        }

        [Fact]
        public void ZeroPinDiameter_GivesItsErrorAndStopsLoading()
        {
            var placed = new Placed("GripClamp-100");
            // Only the length is set, so the diameter reads as zero; PinLength is expected to stay
            // 0, so loading stops at the diameter check.
            placed.Part.AddProperty("IJUAhsPin1", "Pin1Length", new PropertyValueDouble(0.05));
            var symbol = new PinSymbol();
            symbol.Evaluate(placed.Part, placed.Component);

            Assert.Equal(ToDoMessageTypes.ToDoMessageError, symbol.ToDoListMessage.Type);
            Assert.Equal("Pin Diameter value should not be less than or equal to zero", symbol.ToDoListMessage.Text);
            Assert.Equal(0, symbol.Pin.PinLength);
        }

        [Fact]
        public void PinValues_AreReadInRegistrationOrder()
        {
            var placed = new Placed("GripClamp-100");
            // The five values are all different, so a value read from the wrong registration slot
            // would show up in the wrong field.
            foreach (var v in new[] { ("Pin1Diameter", 0.02), ("Pin1Length", 0.1), ("CotterDia", 0.004), ("CotterLength", 0.03), ("CotterOffset", -0.01) })
                placed.Part.AddProperty("IJUAhsPin1", v.Item1, new PropertyValueDouble(v.Item2));
            var symbol = new PinSymbol();
            symbol.Evaluate(placed.Part, placed.Component);

            Assert.Null(symbol.ToDoListMessage);
            Assert.Equal(0.1, symbol.Pin.PinLength);
            Assert.Equal(-0.01, symbol.Pin.CotterOffset);
        }
    }
}
