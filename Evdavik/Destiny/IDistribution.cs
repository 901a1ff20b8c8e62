/*
 * Declares double-valued samplers: IDistribution draws directly, optionally at a level, while the
 * sampler interfaces hold a number and draw through a dispensation.
 */
using System;

namespace Evdavik.Destiny 
{
	/// <summary>
	/// interface für Random Sampler mit double-output
	/// </summary>
	public interface IDistribution
	{
		double Draw();
		double Draw(double niveau);
		double DrawLocked();
		Generator Generator { get; set; }
	}
	public interface IDoubleSampler : ISampler
	{
		double number { get; set; }
	}
	public interface IDrawingSampler : IDoubleSampler
	{
		void Draw(IDispensation disp);
		void DrawLocked(IDispensation disp);
		void ModifyInputUniform(IDispensation disp);
	}
}
