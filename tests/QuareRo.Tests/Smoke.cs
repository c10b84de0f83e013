using Xunit;
public class Smoke { [Fact] public void T() { Assert.Equal(7, (int)QuareRo.cLayers.AtribType.aString); } }
