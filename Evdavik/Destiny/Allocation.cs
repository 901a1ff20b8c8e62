/*
 * Binds distributions to simulation dispensations. GenericAllocator wraps an IDistribution and,
 * for a requested set of AllocationType flags, returns an AllocationSkill that pairs the chosen
 * flags with a delegate. Most of these delegates write one value into slot m_index of an
 * IDispensation. That slot starts at -1 and has to be set through IAllocator.Index before any
 * returned delegate runs. CreateBuffer keeps one sampler per thread. The three IRandomRequest
 * classes each expose a single Draw(): a fresh draw, a locked draw, or a value already stored in a
 * dispensation slot.
 */
using System;
using System.Collections.Generic;
using Evdavik.Sim;

namespace Evdavik.Destiny
{
    public struct AllocationSkill
    {
        public readonly AllocationFunction allocation;
        public readonly AllocationType skill;
        public double ConstValue;
        /// <summary>
        /// Rejects a skill whose DrawOrModify bits are none or all of them, so each instance is
        /// marked as either drawing or modifying. ConstValue starts as NaN.
        /// </summary>
        public AllocationSkill(AllocationType skill, AllocationFunction allocation)
        {
            if ((skill & AllocationType.DrawOrModify) == 0 || (skill & AllocationType.DrawOrModify) == AllocationType.DrawOrModify) throw new ArgumentException("AllocationSkill must specify either Drawing, or Modifying");
            this.allocation = allocation;
            this.skill = skill;
            this.ConstValue = double.NaN;
        }
    }

    public class GenericAllocator : IAllocator, ISampleBufferProvider
    {
        protected IDistribution m_distribution;
        protected int m_index;
        protected List<ISampler> m_sample = new List<ISampler>();

        public GenericAllocator(IDistribution distribution)
        {
            m_distribution = distribution;
            // -1 marks the slot as not yet assigned. The sample methods index rp with it directly,
            // so Index must be set first.
            m_index = -1;
        }

        public IDistribution Distribution { get { return m_distribution; } }

        #region IAllocator Members

        int IAllocator.Index
        {
            get { return m_index; }
            set { m_index = value; }
        }

        protected void DrawSample(IDispensation rp)
        {
            rp[m_index] = m_distribution.Draw();
        }
        protected void DrawSampleLocked(IDispensation rp)
        {
            rp[m_index] = m_distribution.DrawLocked();
        }
        protected void ModifySampleInputUniform(IDispensation rp)
        {
            rp[m_index] = m_distribution.Draw(rp[m_index]);
        }

        #endregion

        #region IAllocatorInterface Members

        public virtual AllocationType AllocationType { get { return AllocationType.Drawing | AllocationType.Modifying | AllocationType.InputUniform; } }

        /// <summary>
        /// Drawing is checked first, so a type with both Drawing and Modifying bits takes the
        /// drawing path. For example, Drawing|DrawLocked returns DrawSampleLocked, and
        /// Drawing|DirectSampling binds to the Draw method of the sampler at
        /// disp.CurrentPoll.RandomSample[m_index], cast to IDrawingSampler.
        /// </summary>
        public virtual AllocationSkill GetAllocationFunction(AllocationType type, IDispensation disp)
        {
            if (type.HasFlag(AllocationType.Drawing))
            {
                // When both direct sampling and locking are requested, the returned skill carries
                // Drawing|DirectSampling, but the delegate is the sampler's DrawLocked.
                if (type.HasFlag(AllocationType.DirectSampling) && type.HasFlag(AllocationType.DrawLocked)) return new AllocationSkill(AllocationType.Drawing | AllocationType.DirectSampling, ((IDrawingSampler)disp.CurrentPoll.RandomSample[m_index]).DrawLocked);
                else if (type.HasFlag(AllocationType.DrawLocked)) return new AllocationSkill(AllocationType.Drawing | AllocationType.DrawLocked, DrawSampleLocked);
                else if (type.HasFlag(AllocationType.DirectSampling)) return new AllocationSkill(AllocationType.Drawing | AllocationType.DirectSampling, ((IDrawingSampler)disp.CurrentPoll.RandomSample[m_index]).Draw);
                return new AllocationSkill(AllocationType.Drawing, this.DrawSample);
            }
            else if (type.HasFlag(AllocationType.Modifying | AllocationType.InputUniform))
            {
                return new AllocationSkill(AllocationType.Modifying | AllocationType.InputUniform, this.ModifySampleInputUniform);
            }
            throw new NotSupportedException("drawing or modifying must be specified");
        }
        #endregion

        #region ISampleBufferProvider Members

        /// <summary>
        /// Searches linearly for an existing sampler whose Competence.thread matches, so repeated
        /// calls for the same thread return the same instance. Otherwise it creates and caches a
        /// sampler whose period and alternative stay -1.
        /// </summary>
        public ISampler CreateBuffer(IDispensationBufferCreator rp)
        {
            for (int i = 0; i < this.m_sample.Count; i++)
            {
                if (m_sample[i].Competence.thread == rp.thread) return m_sample[i];
            }
            var sample = new SimpleDrawingSampler(m_distribution,new Competence(){thread = rp.thread});
            this.m_sample.Add(sample);
            return sample;
        }

        #endregion

        public bool IsSimple()
        {
            return true;
        }
    }

    public class DistributionRequest : IRandomRequest
    {
        IDistribution m_dist;
        public DistributionRequest(IDistribution dist)
        {
            m_dist = dist;
        }
        #region IRandomRequest Members

        public double Draw()
        {
            return m_dist.Draw();
        }
        #endregion
    }

    public class LockedDistributionRequest : IRandomRequest
    {
        IDistribution m_dist;
        public LockedDistributionRequest(IDistribution dist)
        {
            m_dist = dist;
        }
        #region IRandomRequest Members

        public double Draw()
        {
            return m_dist.DrawLocked();
        }
        #endregion
    }

    public class DispensationRequest : IRandomRequest
    {
        IDispensation m_sample;
        int m_index;
        public DispensationRequest(IDispensation sampler, int index)
        {
            m_sample = sampler;
            m_index = index;
        }
        #region IRandomRequest Members

        /// <summary>
        /// Returns whatever is currently stored in the slot and draws nothing new.
        /// </summary>
        public double Draw()
        {
            return m_sample[m_index];
        }
        #endregion
    }


    public class RNCSettings
    {
        public RNCOption option;
        public string filename;
        public RNCSettings()
        {
            this.filename = "numbers.cache";
        }
    }
}
