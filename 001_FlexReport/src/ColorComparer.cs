/*
 * Orders colors for sorting by alpha first, then hue, then saturation, then brightness, with each
 * HSB component rounded before comparing; a pair that ties on all four keys yields 0.
 */
using System.Collections.Generic;
using System.Drawing;
using System;

internal class ColorComparer : IComparer<Color>
{
    public int Compare(Color x, Color y)
    {
        byte xA = x.A;
        byte yA = y.A;

        float xHue = x.GetHue();
        float yHue = y.GetHue();

        float xSaturation = x.GetSaturation();
        float ySaturation = y.GetSaturation();

        float xBrightness = x.GetBrightness();
        float yBrightness = y.GetBrightness();

        // Rounding to six decimals with banker's rounding makes components that differ only past
        // the sixth decimal compare as equal, so such colors fall through to the next key.
        xHue = (float)Math.Round(xHue, 6, MidpointRounding.ToEven);
        yHue = (float)Math.Round(yHue, 6, MidpointRounding.ToEven);
        xSaturation = (float)Math.Round(xSaturation, 6, MidpointRounding.ToEven);
        ySaturation = (float)Math.Round(ySaturation, 6, MidpointRounding.ToEven);
        xBrightness = (float)Math.Round(xBrightness, 6, MidpointRounding.ToEven);
        yBrightness = (float)Math.Round(yBrightness, 6, MidpointRounding.ToEven);

        int result = 0;
        // Example: opaque red (hue 0) against opaque blue (hue 240) ties on alpha 255 and returns
        // -1 at the hue test.
        if (xA < yA)
        {
            result = -1;
        }
        else if (xA > yA)
        {
            result = 1;
        }
        else if (xHue < yHue)
        {
            result = -1;
        }
        else if (xHue > yHue)
        {
            result = 1;
        }
        else if (xSaturation < ySaturation)
        {
            result = -1;
        }
        else if (xSaturation > ySaturation)
        {
            result = 1;
        }
        else if (xBrightness < yBrightness)
        {
            result = -1;
        }
        else if (xBrightness > yBrightness)
        {
            result = 1;
        }

        return result;
    }
}
