/*
 * Holds a timestamp and a string-keyed dictionary of process values as passed to the constructor,
 * exposing both read-only; the dictionary itself is stored without copying, so later changes by
 * the caller show through.
 */
using System;
using System.Collections.Generic;

namespace Draviria.Integration
{
    public class MeasurementRecord : IMeasurementRecord
    {
        private DateTime timeStamp;
        private IDictionary<string, object> processValue;

        public MeasurementRecord(DateTime timeStamp, IDictionary<string, object> processValue)
        {
            this.timeStamp = timeStamp;
            this.processValue = processValue;
        }

        public virtual DateTime TimeStamp
        {
            get { return this.timeStamp; }
        }
        public virtual IDictionary<string, object> ProcessValue
        {
            get { return this.processValue; }
        }
    }
}
