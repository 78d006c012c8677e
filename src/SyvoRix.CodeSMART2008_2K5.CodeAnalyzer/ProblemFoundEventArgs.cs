/*
 * Event argument types that each carry one value to event handlers. The two problem variants hold
 * an IProblem, and the implementor and inheritance variants hold an IElement. Each value is set
 * once in the constructor and exposed as a public readonly field.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    class ProblemFoundEventArgs : EventArgs
    {
        public readonly IProblem problem;
        public ProblemFoundEventArgs(IProblem problem)
        {
            this.problem = problem;
        }
    }

    class PossibleProblemFoundEventArgs : EventArgs
    {
        public readonly IProblem problem;
        public PossibleProblemFoundEventArgs(IProblem problem)
        {
            this.problem = problem;
        }
    }

    class ImplementorFoundEventArgs : EventArgs
    {
        public readonly IElement element;
        public ImplementorFoundEventArgs(IElement element)
        {
            this.element = element;
        }
    }
    class InheritanceFoundEventArgs : EventArgs
    {
        public readonly IElement element;
        public InheritanceFoundEventArgs(IElement element)
        {
            this.element = element;
        }
    }

}
