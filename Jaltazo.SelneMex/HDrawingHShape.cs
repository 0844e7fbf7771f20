/*
 * Empty class that the shape controls' toolbox bitmap attributes reference by type.
 */
namespace Jaltazo {
    internal class HDrawingHShape {
        public HDrawingHShape() {
        }
    }
}
