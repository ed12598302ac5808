/*
 * Exposes a parameter count and an untyped enumerator, and sets a Parameter by string key.
 */
using System;
using System.Collections;
using sellaro.exception;

namespace sellaro.sizing
{
	public interface DBPersistent
    {
        int ParameterCount {  get; }
        IEnumerator ParameterEnumerator {  get; }
        void setParameter(String s, Parameter parameter);
    }
}
