// Stand-in for devDept.Graphics (materials, background settings, enums) of the Eyeshot 3D viewer.
using System.Drawing;

namespace devDept.Graphics
{
    public enum backgroundStyleType { Solid, Gradient, LinearGradient, CubicGradient, Image }
    public enum colorThemeType { Auto, Light, Dark }
    public enum projectionType { Perspective, Orthographic }

    public class Material
    {
        public Material() { }
        public Material(string name) { Name = name; }
        public Material(string name, Color diffuse) { Name = name; Diffuse = diffuse; }

        public string Name { get; set; }
        public Color Diffuse { get; set; } = Color.Gray;
        public Color Ambient { get; set; } = Color.Black;
        public Color Specular { get; set; } = Color.White;
        public float Transparency { get; set; }
        public string TextureFile { get; set; }
    }

    /// <summary>Background of a viewport, as the designer gives it.</summary>
    public class BackgroundSettings
    {
        public BackgroundSettings(params object[] args) { Arguments = args; }
        public object[] Arguments { get; }
        public backgroundStyleType StyleMode => Arguments.Length > 0 && Arguments[0] is backgroundStyleType s ? s : backgroundStyleType.Solid;
        public Color TopColor => Arguments.Length > 1 && Arguments[1] is Color c ? c : Color.White;
        public Color BottomColor => Arguments.Length > 2 && Arguments[2] is Color c ? c : Color.White;
    }
}
