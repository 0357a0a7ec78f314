// Stands in for NationalInstruments.Common (Measurement Studio): the ComplexDouble value that the wizard graphs plot.
namespace NationalInstruments
{
    public struct ComplexDouble
    {
        public ComplexDouble(double real, double imaginary) { Real = real; Imaginary = imaginary; }
        public double Real { get; set; }
        public double Imaginary { get; set; }
    }
}
