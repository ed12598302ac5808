/*
 * Makes MSRotaryTable available unchanged under another type name; the constructor only calls the
 * base constructor.
 */
using sellaro;
using sellaro.units;
using sellaro.sizing;
using sellaro.mechanicalcomponent;
using sellaro.sizinginterfaces;

namespace quavavia.productset
{
    public class RotaryIndexer : quavavia.mechanicalcomponent.MSRotaryTable
    {
        public RotaryIndexer() : base()
        {
        }
    }
}
