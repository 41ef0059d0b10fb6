using System;
using System.Linq.Expressions;
using AutoMapper;

namespace SPOT.Mobile.Client.Core.Common.Extensions
{
    public static class MappingExtensions
    {
        /// <summary>
        /// Leaves the destination member unmapped.
        /// </summary>
        public static IMappingExpression<TSource, TDestination> Ignore<TSource, TDestination, TMember>(
            this IMappingExpression<TSource, TDestination> map, Expression<Func<TDestination, TMember>> destinationMember)
        {
            return map.ForMember(destinationMember, opt => opt.Ignore());
        }

        /// <summary>
        /// Maps the destination member from an expression over the source.
        /// </summary>
        public static IMappingExpression<TSource, TDestination> Map<TSource, TDestination, TMember, TSourceMember>(
            this IMappingExpression<TSource, TDestination> map, Expression<Func<TDestination, TMember>> destinationMember,
            Expression<Func<TSource, TSourceMember>> sourceMember)
        {
            return map.ForMember(destinationMember, opt => opt.MapFrom(sourceMember));
        }
    }
}
