/*
 * Pairs a text label with a double factor; both stay settable after construction.
 */
namespace WelraRio {
    public class ZoomObject {
        public ZoomObject(string inText, double inFactor) {
            Text = inText;
            Factor = inFactor;
        }

        public double Factor { get; set; }

        public string Text { get; set; }
    }
}
