// Stand-in for devDept.Graphics (materials, background settings, enums) of the Eyeshot 3D viewer.
using System.Drawing;

namespace devDept.Graphics
{
    public enum backgroundStyleType { Solid, Gradient, LinearGradient, CubicGradient, Image }
    public enum colorThemeType { Auto, Light, Dark }
    public enum projectionType { Perspective, Orthographic }

    public class Material
    {
        public Material(string name) { Name = name; }

        public string Name { get; set; }
        public Color Diffuse { get; set; } = Color.Gray;
        public float Transparency { get; set; }
    }

    /// <summary>Background of a viewport, as the designer gives it.</summary>
    public class BackgroundSettings
    {
        public BackgroundSettings(params object[] args) { Arguments = args; }
        public object[] Arguments { get; }
    }
}
