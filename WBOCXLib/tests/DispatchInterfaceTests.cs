using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using WBOCXLib;
using Xunit;

public class DispatchInterfaceTests
{
    // A caller dispatching through _DWbocx reaches the control by DispId, so a method missing
    // from the interface, or numbered differently there, calls the wrong thing.
    [Fact]
    public void EveryMethodOfTheClassHasTheSameDispIdInTheDispatchInterface()
    {
        var methods = typeof(WbocxClass).GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly);
        Assert.Equal(91, methods.Length);
        foreach (var method in methods)
        {
            var types = method.GetParameters().Select(p => p.ParameterType).ToArray();
            var inInterface = typeof(_DWbocx).GetMethod(method.Name, types);
            Assert.True(inInterface != null, method.Name + " is missing from _DWbocx");
            Assert.Equal(method.ReturnType, inInterface.ReturnType);
            Assert.Equal(method.GetCustomAttribute<DispIdAttribute>().Value, inInterface.GetCustomAttribute<DispIdAttribute>().Value);
        }
    }
}
