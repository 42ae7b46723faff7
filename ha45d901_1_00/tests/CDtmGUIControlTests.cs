/*
 * Checks that registering CDtmGUIControl lists its ProgIdId under the HART protocol, and that
 * unregistering it removes that entry again.
 */
using IKS.DTM.FDT.Runtime;
using Xunit;

namespace ha45d901_1_00.Tests
{
    public class CDtmGUIControlTests
    {
        [Fact]
        public void RegisterFunction_RegistersForHart_UnregisterFunctionRemoves()
        {
            CDtmGUIControl.RegisterFunction(typeof(CDtmGUIControl));
            Assert.Contains(CDtmGUIControl.ProgIdId, CRTRegisterServices.GetRegistered(CRTRegisterServices.RTCommProtocolId.commProtocolHART));

            // Unregistering runs after the first check, so this one expects the entry added by
            // RegisterFunction to be gone.
            CDtmGUIControl.UnregisterFunction(typeof(CDtmGUIControl));
            Assert.DoesNotContain(CDtmGUIControl.ProgIdId, CRTRegisterServices.GetRegistered(CRTRegisterServices.RTCommProtocolId.commProtocolHART));
        }
    }
}
